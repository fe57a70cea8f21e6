/*
 * Tests for DialControl that call its protected mouse and paint handlers through a small subclass.
 * They check that Level is clamped and raises Changed, that a press or drag sets Level from the
 * pointer's angle around the centre, and that a pointer in the bottom gap gives the nearer end.
 * They also check how Text applies TextFormat and what gets painted.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SOLDERA.Controls;
using Xunit;

namespace CsTests
{
    public class DialControlTests
    {
        /// <summary>
        /// This subclass exists only so the tests can call OnMouseDown, OnMouseMove, OnMouseUp and
        /// OnPaint directly.
        /// </summary>
        class MouseDial : DialControl
        {
            static MouseEventArgs A(int x, int y) => new MouseEventArgs(MouseButtons.Left, 1, x, y, 0);
            public void Press(int x, int y) { OnMouseDown(A(x, y)); OnMouseUp(A(x, y)); }
            /// <summary>
            /// Presses at the first point, moves through the rest and then releases at (0, 0), not
            /// at the last point.
            /// </summary>
            public void Drag(params Point[] p) { OnMouseDown(A(p[0].X, p[0].Y)); foreach (var q in p.Skip(1)) OnMouseMove(A(q.X, q.Y)); OnMouseUp(A(0, 0)); }
            public Bitmap Draw()
            {
                var b = new Bitmap(Width, Height);
                // Paints into an off-screen bitmap the size of the control, so the tests can read
                // its pixels.
                using (var g = Graphics.FromImage(b)) OnPaint(new PaintEventArgs(g, ClientRectangle));
                return b;
            }
        }

        // the program's heading dials: 0..359 over the full turn; the centre is (54, 54)
        static MouseDial Heading() => new MouseDial { Size = new Size(108, 108), Minimum = 0, Maximum = 359, Angle = 360 };

        [Fact]
        public void LevelIsClampedAndEachChangeRaisesChanged()
        {
            var dial = Heading();
            int changes = 0;
            dial.Changed += (s, e) => changes++;
            // 400 is above Maximum 359 and -5 is below Minimum 0, so both are clamped, and each
            // assignment counts as one change.
            dial.Level = 400;
            Assert.Equal(359, dial.Level);
            dial.Level = -5;
            Assert.Equal(0, dial.Level);
            Assert.Equal(2, changes);
        }

        [Fact]
        public void PressAndDragSetLevelFromThePointerAngle()
        {
            var dial = Heading();
            int changes = 0;
            dial.Changed += (s, e) => changes++;
            // Measured clockwise from the bottom, left is 90, top is 180 and right is 270, which
            // matches the ranges asserted here and below.
            dial.Press(104, 54);   // right of the centre: a quarter turn past the bottom start
            Assert.InRange(dial.Level, 269, 271);
            // The press and its release together count as one change.
            Assert.Equal(1, changes);
            dial.Drag(new Point(54, 10), new Point(10, 54));   // top, then left
            Assert.InRange(dial.Level, 89, 91);
            dial.Press(54, 54);   // the centre itself keeps the level
            Assert.InRange(dial.Level, 89, 91);
        }

        [Fact]
        public void PointerInTheGapBeyondAngleGivesTheNearerEnd()
        {
            var dial = new MouseDial { Size = new Size(108, 108), Minimum = 10, Maximum = 20 };   // Angle 270: a gap at the bottom
            dial.Press(44, 100);   // just left of the bottom, before the start
            // A pointer in the gap does not wrap around: it gives Minimum on the start side and
            // Maximum on the end side.
            Assert.Equal(10, dial.Level);
            dial.Press(64, 100);   // just right of the bottom, past the end
            Assert.Equal(20, dial.Level);
        }

        [Fact]
        public void TextIsTheFormattedLevelOrThePlainLevel()
        {
            var dial = new DialControl { Level = 42 };
            Assert.Equal("42", dial.Text);
            dial.TextFormat = "{0:000} deg";
            Assert.Equal("042 deg", dial.Text);
            // The format refers to argument index 1, which has no value, and the test expects the
            // plain level rather than an exception.
            dial.TextFormat = "{1}";
            Assert.Equal("42", dial.Text);
        }

        [Fact]
        public void PaintsLevelRangeIndicatorAndBorder()
        {
            var dial = new MouseDial { Size = new Size(120, 140), ShowLevel = true, RangeIndicator = true, RangeIndicatorWidth = 4,
                RangeIndicatorColor = Color.Red, ForeColor = Color.Blue, BorderStyle = BorderStyle.FixedSingle };
            Bitmap b;
            // Showing the form and pumping messages creates the control before it is drawn.
            using (var f = new Form()) { f.Controls.Add(dial); f.Show(); Application.DoEvents(); b = dial.Draw(); }
            var px = Enumerable.Range(0, 120 * 140).Select(i => b.GetPixel(i % 120, i / 120)).ToList();
            Assert.Contains(px, c => c.ToArgb() == Color.Red.ToArgb());               // the range arc
            // Skipping 120 rows of 120 pixels leaves the bottom 20 rows, and the blue text is
            // matched by thresholds rather than by an exact colour.
            Assert.Contains(px.Skip(120 * 120), c => c.B > 200 && c.R < 100);         // the level text at the bottom
        }
    }
}
