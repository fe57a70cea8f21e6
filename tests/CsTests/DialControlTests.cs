using System;
using System.Windows.Forms;
using SOLDERA.Controls;
using Xunit;

namespace CsTests
{
    public class DialControlTests
    {
        class MouseDial : DialControl
        {
            public void Press(int x, int y) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
        }

        [Fact]
        public void LeftClickSetsLevelFromThePointerAngle()
        {
            var dial = new MouseDial { Size = new System.Drawing.Size(108, 108), Minimum = 0, Maximum = 359, Angle = 360, Intervals = 360 };
            int changes = 0;
            dial.Changed += (s, e) => changes++;
            dial.Press(104, 54);   // right of the centre (54, 54): a quarter turn past the bottom start
            Assert.InRange(dial.Level, 269, 271);
            Assert.Equal(1, changes);
        }
    }
}
