/*
 * Tests for Map and for its Cell and WindFlag helpers, run through a TestMap subclass that calls
 * the protected mouse and paint handlers directly. TestMap keeps the grid from
 * GridInitialiseEvent, and later tests also store the cells from CellSelectedEvent in the same
 * field. The tests cover grid sizing, paint-mode selection with brushes and right presses,
 * per-layer cell drawing, GetImage blending and grid points, wheel zoom limits, middle-button
 * panning, marquee snapping and wind-flag barbs.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using MapControl;
using Xunit;

namespace CsTests
{
    public class MapTests
    {
        class TestMap : Map
        {
            public Cell[] Cells; public MouseButtons Button;
            public TestMap(int w, int h)
            {
                // Subscribes before InitalizeImage so the first grid is captured. The handler
                // stays attached, so changing Rows or Columns later replaces Cells as well.
                GridInitialiseEvent += (s, e) => Cells = e.cell;
                InitalizeImage(Fill(new Bitmap(w, h), Color.Green));
            }
            static MouseEventArgs A(MouseButtons b, int x, int y) => new MouseEventArgs(b, 1, x, y, 0);
            public void Move(int x, int y, MouseButtons b = MouseButtons.None) => OnMouseMove(A(b, x, y));
            public void Down(MouseButtons b, int x, int y) => OnMouseDown(A(b, x, y));
            public void Up(MouseButtons b, int x, int y) => OnMouseUp(A(b, x, y));
            public void Click(MouseButtons b, int x, int y) => OnMouseClick(A(b, x, y));
            public void Wheel(int delta) => OnMouseWheel(new MouseEventArgs(MouseButtons.None, 0, 0, 0, delta));
            public Bitmap Screen()
            {
                var b = new Bitmap(Width, Height);
                using (var g = Graphics.FromImage(b)) OnPaint(new PaintEventArgs(g, ClientRectangle));
                return b;
            }
        }

        static Bitmap Fill(Bitmap b, Color c) { using (var g = Graphics.FromImage(b)) g.Clear(c); return b; }
        static Bitmap Draw(Cell c, DisplayLayer layer) { var b = new Bitmap(32, 32); using (var g = Graphics.FromImage(b)) c.Draw(g, layer); return b; }
        /// <summary>
        /// Returns the ARGB values in row-major order, so whole images can be compared.
        /// </summary>
        static int[] Pixels(Bitmap b) => Enumerable.Range(0, b.Width * b.Height).Select(i => b.GetPixel(i % b.Width, i / b.Width).ToArgb()).ToArray();
        /// <summary>
        /// Sorted "X,Y" text, so the assertions do not depend on the order the cells arrive in.
        /// </summary>
        static string Cells(Cell[] cells) => string.Join(" ", cells.Select(c => c.X + "," + c.Y).OrderBy(s => s));

        [Fact]
        public void GridOverTheImageHandsOutItsCells()
        {
            var map = new TestMap(640, 480);
            Assert.Equal(100, map.Cells.Length);   // 10 x 10 before Rows/Columns are set
            map.Rows = 4;
            map.Columns = 3;
            Assert.Equal(12, map.Cells.Length);
            // With Rows 4 and Columns 3, X runs from 0 to 3 and Y from 0 to 2. The cells stay 32
            // px, so X 3 starts at 3*32 = 96 and Y 2 starts at 2*32 = 64.
            Assert.Equal(new RectangleF(96, 64, 32, 32), map.Cells.Single(c => c.X == 3 && c.Y == 2).rect);
            Assert.Equal(new Size(640, 480), map.GetImage().Size);   // the 4 x 3 grid is scaled over the whole image
        }

        [Fact]
        public void PaintModeRaisesTheHighlightedCellsAndRightClickPicksOne()
        {
            var map = new TestMap(320, 320) { mode = selectMode.Border };   // the program's mode; 10 x 10 cells of 32 px
            map.Move(5, 5);   // no handler yet: nothing raised, nothing thrown
            map.Down(MouseButtons.Left, 5, 5);
            map.Down(MouseButtons.Right, 5, 5);
            var rowCol = Point.Empty;
            // The handler reuses the Cells and Button fields to record what each event carried.
            map.CellSelectedEvent += (s, e) => { map.Cells = e.cell; map.Button = e.button; rowCol = e.cellRowCol; };
            map.Move(3 * 32 + 5, 2 * 32 + 5, MouseButtons.Left);
            Assert.Equal("3,2", Cells(map.Cells));
            Assert.Equal(new Point(3, 2), rowCol);   // the cell now under the mouse
            Assert.Equal(MouseButtons.Left, map.Button);
            map.Cells = null;
            map.Move(3 * 32 + 20, 2 * 32 + 20);   // same cell: no new event
            Assert.Null(map.Cells);
            map.brushSize = 2;
            map.Move(5 * 32 + 5, 5 * 32 + 5);
            // Brush size 2 over cell (5,5) selects the 3 x 3 block from 4 to 6 on both axes.
            Assert.Equal("4,4 4,5 4,6 5,4 5,5 5,6 6,4 6,5 6,6", Cells(map.Cells));
            // A right press picks only the cell under the pointer, whatever brushSize is.
            map.Down(MouseButtons.Right, 32 + 5, 32 + 5);
            Assert.Equal("1,1", Cells(map.Cells));
            Assert.Equal(MouseButtons.Right, map.Button);
            map.Cells = null;
            map.Down(MouseButtons.Right, 330, 10);   // right of the grid: nothing picked
            Assert.Null(map.Cells);
            map.Columns = 5;   // 10 x 5 cells
            map.Move(3 * 32 + 5, 2 * 32 + 5);
            // After the grid changes, a move raises the event again, and cellRowCol still gives
            // the cell's X and Y.
            Assert.Equal(new Point(3, 2), rowCol);
        }

        [Fact]
        public void CellDrawsTheChosenLayersValue()
        {
            // A Cell takes a pixel rectangle plus its X and Y. A 32 px square matches the bitmap
            // the Draw helper uses.
            var c = new Cell(new Rectangle(0, 0, 32, 32), 0, 0) { pressure = 1013 };
            var p1013 = Pixels(Draw(c, DisplayLayer.PRESSURE));
            c.pressure = 990;
            // The drawing depends on the pressure value, so changing the value changes the pixels.
            Assert.NotEqual(p1013, Pixels(Draw(c, DisplayLayer.PRESSURE)));
            int black = Color.Black.ToArgb();
            Assert.DoesNotContain(black, Pixels(Draw(c, DisplayLayer.TYPE)));
            Assert.Contains(black, Pixels(Draw(c, DisplayLayer.WIND)));   // the wind flag
        }

        [Fact]
        public void GetImageRendersBackgroundGridAndCellsAndFollowsOpacityAndDisplayGrid()
        {
            var map = new TestMap(320, 320) { opacity = 32 };
            var img = map.GetImage();
            Color cell = img.GetPixel(8, 8), dot = img.GetPixel(32, 32);
            // At opacity 32, about 1/8 of LightBlue (173, 216, 230) over Green (0, 128, 0) gives
            // roughly (22, 139, 29), which is low nonzero red with green above 100.
            Assert.True(cell.G > 100 && cell.R > 0 && cell.R < 60, cell.ToString());   // light blue cell over the green picture
            Assert.True(dot.R > 150 && dot.G < 100, dot.ToString());                    // red grid point
            map.DisplayGrid = false;
            // Without the grid, the grid point at (32, 32) shows the same cell colour as (8, 8).
            Assert.Equal(cell, map.GetImage().GetPixel(32, 32));
            map.opacity = 255;
            // At full opacity the cell hides the picture completely.
            Assert.Equal(Color.LightBlue.ToArgb(), map.GetImage().GetPixel(8, 8).ToArgb());
            map.opacity = 32;
        }

        [Fact]
        public void WheelZoomIsClampedAndSizesTheScrollBars()
        {
            var map = new TestMap(2000, 2000);
            var h = map.Controls.OfType<HScrollBar>().Single();
            int max = h.Maximum;
            map.Wheel(120);
            // Each 120-unit wheel notch adds 0.1 to the starting zoom of 1.
            Assert.Equal(1.1f, map.zoom, 3);
            Assert.True(h.Maximum > max);
            for (int i = 0; i < 60; i++) map.Wheel(120);
            // Sixty notches would go past 5, but zoom stops there, and on the way down it stops at
            // 0.1.
            Assert.Equal(5f, map.zoom);
            for (int i = 0; i < 60; i++) map.Wheel(-120);
            Assert.Equal(0.1f, map.zoom, 3);
            Assert.Equal(0, h.Maximum);   // the whole picture fits
        }

        [Fact]
        public void MiddleButtonPansAndRestoresTheMode()
        {
            var map = new TestMap(2000, 2000);
            map.Down(MouseButtons.Middle, 200, 200);
            Assert.Equal(selectMode.PAN, map.mode);
            map.Move(150, 170, MouseButtons.Middle);
            // Moving the pointer 50 left and 30 up moves the offset 50 right and 30 down, and the
            // horizontal scroll bar follows.
            Assert.Equal(new Point(50, 30), new Point(map.offsetX, map.offsetY));
            Assert.Equal(50, map.Controls.OfType<HScrollBar>().Single().Value);
            map.Up(MouseButtons.Middle, 150, 170);
            Assert.Equal(selectMode.PAINT, map.mode);
            var h = map.Controls.OfType<HScrollBar>().Single();
            // Dragging from h.Maximum - 60 to 0 pans that far on top of the earlier 50, which
            // reaches the picture's right edge.
            map.Down(MouseButtons.Middle, h.Maximum - 60, 200);
            map.Move(0, 200, MouseButtons.Middle);   // to the picture's right edge
            for (int i = 0; i < 3; i++) map.Wheel(-120);   // zoom 0.7: the edge stays at the view's
            // At zoom about 0.7 the picture is about 1400 px wide, so offsetX is that width minus
            // the scroll bar's width, which keeps the picture's right edge at the view's edge.
            Assert.Equal((int)(2000 * map.zoom) - h.Width, map.offsetX);
            Assert.Equal(map.offsetX, h.Value);
            for (int i = 0; i < 6; i++) map.Wheel(-120);   // zoom 0.1: the whole picture fits
            Assert.Equal(new Point(0, 0), new Point(map.offsetX, map.offsetY));
        }

        [Fact]
        public void MarqueeDrawsAClosedSelectionUntilRightClick()
        {
            var map = new TestMap(320, 320) { mode = selectMode.MARQUEE };
            int green = Color.Green.ToArgb();
            // Presses, traces a rectangle through its four corners back to the start and releases
            // there, which closes the selection.
            Action<int, int, int, int> drag = (x0, y0, x1, y1) =>
            {
                map.Down(MouseButtons.Left, x0, y0);
                foreach (var p in new[] { new Point(x0, y0), new Point(x1, y0), new Point(x1, y1), new Point(x0, y1), new Point(x0, y0) })
                    map.Move(p.X, p.Y, MouseButtons.Left);
                map.Up(MouseButtons.Left, x0, y0);
            };
            drag(33, 33, 127, 127);
            // 33 and 127 snap to the grid points 32 and 128, so the top edge lies on y = 32.
            Assert.Equal(green, map.Screen().GetPixel(80, 32).ToArgb());   // edge snapped to the grid points
            map.Click(MouseButtons.Right, 80, 80);
            // A right click removes the selection.
            Assert.NotEqual(green, map.Screen().GetPixel(80, 32).ToArgb());
            map.Down(MouseButtons.Left, 33, 33);
            foreach (var y in new[] { 33, 127 }) map.Move(127, y, MouseButtons.Left);
            map.Up(MouseButtons.Left, 127, 127);   // not back at the start: dropped
            // (128, 80) is where the right edge of the unclosed shape would have been.
            Assert.NotEqual(green, map.Screen().GetPixel(128, 80).ToArgb());
            map.zoom = 3;   // points 96 px apart
            map.Down(MouseButtons.Middle, 200, 200);
            map.Move(104, 104, MouseButtons.Middle);   // pan by 96: points drawn at 0, 96, 192...
            map.Up(MouseButtons.Middle, 104, 104);
            // 132 is 36 px from 96 and 60 px from 192, and 324 is 36 px from 288, so the corners
            // snap to 96 and 288.
            drag(132, 132, 324, 324);
            Assert.Equal(green, map.Screen().GetPixel(150, 96).ToArgb());   // edge on the drawn points 96 and 288
        }

        [Fact]
        public void WindFlagBarbsFollowTheSpeed()
        {
            // Cloned so that each assertion works on its own copy of the path.
            Func<float, GraphicsPath> flag = s => (GraphicsPath)WindFlag.CreateFlag(s).Clone();
            Assert.Equal(4, flag(5).PointCount);                      // shaft and one barb...
            Assert.Equal(0.2f, flag(5).GetBounds().Right, 3);         // ...a short one
            Assert.Equal(0.4f, flag(10).GetBounds().Right, 3);        // one long barb
            // Two long barbs and one short one: 2 shaft points plus 2 per barb gives 8.
            Assert.Equal(8, flag(25).PointCount);                     // two long, one short
            Assert.Equal(flag(25).PathPoints, flag(27).PathPoints);   // 27 still rounds to 25
            // A pennant adds three points to the shaft's two.
            Assert.Equal(5, flag(50).PointCount);                     // shaft and a pennant
            // 2 for the shaft, 3 for the pennant and 2 for each barb gives 9.
            Assert.Equal(9, flag(65).PointCount);                     // pennant, long and short barb
        }
    }
}
