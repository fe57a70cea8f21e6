/*
 * Draws a bitmap with a square grid of cells laid over it, applies zoom and scroll offsets, and
 * reports cell picks to listeners through CellSelectedEvent. Changing Rows, Columns or the image
 * rebuilds the corner-point lattice and the cell array in InitialiseGrid, which also recomputes
 * gridScale so the grid spans the image width. Changing zoom refreshes the scroll ranges, clamps
 * the offsets and rebuilds the scaled points that marquee snapping searches. The mode field
 * decides how mouse input is read: PAINT highlights the cells under a brush radius and raises
 * events, MARQUEE builds a path from the grid points nearest the cursor, and a middle-button drag
 * switches to PAN until release. Paint serves both the screen, with zoom, offset and scroll-bar
 * clipping, and GetImage, which renders at 1:1. WindFlag is a static helper that builds a shaft,
 * barbs and triangles into one shared GraphicsPath, chosen by speed thresholds.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace MapControl
{
    public partial class Map : UserControl
    {
        #region Data
        public event CellSelectedHandler CellSelectedEvent;
        public event GridInitialiseHandler GridInitialiseEvent;
        /// <summary>
        /// Size of one cell in grid units. The whole grid measures cellSize*Rows by
        /// cellSize*Columns and is then scaled by gridScale into image pixels; with the defaults of
        /// 32 and 10x10 the grid is 320 units wide.
        /// </summary>
        private int cellSize = 32;             // default cell size    
        /// <summary>
        /// Lattice of (Rows+1)*(Columns+1) cell corners in grid units, rebuilt by InitialiseGrid
        /// and drawn as dots by DrawGrid.
        /// </summary>
        private PointF[] pointList;            // point list defining cell grid
        private Cell[] cellList;               // cell array holding all cells          
        /// <summary>
        /// pointList multiplied by gridScale and zoom, so it is in zoomed image pixels without the
        /// scroll offset. It must be rebuilt whenever zoom or the grid changes, because
        /// GetClosestPoint searches it.
        /// </summary>
        private PointF[] scalePoints;          // grid scaled point list
        /// <summary>
        /// Marquee vertices in the order they were snapped; DrawSelection joins them with lines.
        /// </summary>
        private List<PointF> selPointList = new List<PointF>();
        /// <summary>
        /// pl and plType are parallel lists of points and path point types, and gp is rebuilt from
        /// them on every new vertex. They must stay the same length for the GraphicsPath
        /// constructor.
        /// </summary>
        private List<PointF> pl = new List<PointF>();
        private List<byte> plType = new List<byte>();
        /// <summary>
        /// Mouse location at the previous pan step; each move scrolls by the difference and then
        /// stores the new location.
        /// </summary>
        private Point previousMousePoisition;  // panning variable          
        /// <summary>
        /// Highlighted cell region in grid units from the previous paint-mode move. It is unioned
        /// into the next invalidation so the old highlight is repainted away.
        /// </summary>
        Region lastPaintRegion = new Region(); // detect painted cells

        DisplayLayer _layer;
        /// <summary>
        /// Setting Layer only triggers a repaint; the value is passed to each Cell.Draw call in
        /// Paint.
        /// </summary>
        public DisplayLayer Layer { get { return _layer; } set { _layer = value; Invalidate(); } }

        /// <summary>
        /// Cells under the current brush. OnMouseMove refreshes them in paint mode, and they are
        /// drawn highlighted only on screen paints.
        /// </summary>
        private List<Cell> highlightedCellList = new List<Cell>();
        /// <summary>
        /// cellList index reported by the last paint-mode move, -1 at first; a move raises an event
        /// only when this index changes.
        /// </summary>
        int MouseOverCell = -1;               // cell which mouse is currently over
        /// <summary>
        /// Brush radius measured in cells. Above 1, every cell whose centre lies closer than
        /// brushSize*cellSize to the hovered cell's centre is included.
        /// </summary>
        public float brushSize = 1;           // number of adjacent cells painted

        /// <summary>
        /// gridScale is the image width divided by the grid width and turns grid units into image
        /// pixels. For a 640-pixel image and a 320-unit grid it is 2, and imgScale is 0.5. Only
        /// widths are used, so the vertical direction uses the same ratio.
        /// </summary>
        private float gridScale;              // scale between image and grid
        private float imgScale;               // scale between grid and image

        private Brush brush = new SolidBrush(Color.Red);
        private Brush selectedBrush = new SolidBrush(Color.FromArgb(30, Color.Blue));
        private Brush cellBrush = new SolidBrush(Color.FromArgb(30, Color.Gold));
        /// <summary>
        /// Marquee path. OnMouseMove replaces it on each new vertex, it is reset when a release
        /// leaves the marquee unclosed, and Dispose releases it.
        /// </summary>
        private GraphicsPath gp = new GraphicsPath();
        private Pen pen = new Pen(Color.Green, 2);
        private SizeF gridSize;

        public bool DisplayGrid = true;       // boolean option to show grid

        /// <summary>
        /// Client area minus the scroll bar thicknesses, which is the viewport the zoomed image
        /// scrolls within; the scroll ranges and the zoom clamping are computed against it.
        /// </summary>
        Rectangle destRect
        {
            get
            {
                Rectangle rc = this.ClientRectangle;
                rc.Width -= vScrollBar1.Width;
                rc.Height -= hScrollBar1.Height;
                return rc;
            }
        }

        private int _offsetX;
        private int _offsetY;
        private int _rows;
        private int _columns;
        /// <summary>
        /// Mirrors Cell.opacity, which the setter assigns through the type name, so one value
        /// applies to every Cell.
        /// </summary>
        private int _opacity;
        /// <summary>
        /// Screen zoom factor; the setter keeps it between 0.1 and 5.
        /// </summary>
        private float _zoom;

        /// <summary>
        /// Chooses how mouse events are read. A middle press saves it in previousMode and switches
        /// to PAN, and the middle release restores it.
        /// </summary>
        public selectMode mode;
        private selectMode previousMode;
        private Image img;
        /// <summary>
        /// Reusable transform for Paint; each call resets it before use, and Dispose releases it.
        /// </summary>
        private Matrix mx;

        /// <summary>
        /// Scroll position in screen pixels of the zoomed image. Paint subtracts it after zooming,
        /// and hit tests add it to mouse positions; setting it repaints.
        /// </summary>
        public int offsetX
        {
            get
            {
                return _offsetX;
            }

            set
            {
                _offsetX = value;
                Invalidate();
            }
        }

        public int offsetY
        {
            get
            {
                return _offsetY;
            }

            set
            {
                _offsetY = value;
                Invalidate();
            }
        }

        /// <summary>
        /// Setting Rows or Columns rebuilds the whole grid, replacing every Cell object and raising
        /// GridInitialiseEvent.
        /// </summary>
        public int Rows
        {
            get
            {
                return _rows;
            }

            set
            {
                _rows = value;
                InitialiseGrid();
            }
        }

        public int Columns
        {
            get
            {
                return _columns;
            }

            set
            {
                _columns = value;
                InitialiseGrid();
            }
        }

        public int opacity
        {
            get
            {
                return _opacity;
            }

            set
            {
                Cell.opacity = value;
                _opacity = value;
                Invalidate();
            }
        }

        public float zoom
        {
            get
            {
                return _zoom;
            }

            set
            {
                // Zero or negative values become 0.1 and values above 5 become 5, so mouse-wheel
                // steps of 0.1 stop at these bounds.
                if (value <= 0)
                {
                    _zoom = 0.1f;
                }
                else if (value > 5)
                {
                    _zoom = 5F;
                }
                else
                    _zoom = value;

                // Scroll ranges are recomputed for the new zoom first. Each offset is then clamped
                // to the scrollable overflow (zoomed size minus viewport, never below 0) and
                // applied through the scroll handler, so bar and offset agree. For example, a
                // 1000-pixel-wide image at zoom 0.5 in a 500-pixel viewport has no overflow, so
                // offsetX becomes 0.
                InitaliseScrollBars();
                hScrollBar1_Scroll(this, new ScrollEventArgs(ScrollEventType.ThumbPosition, Math.Min(offsetX, Math.Max(0, (int)(img.Width * zoom) - destRect.Width))));
                vScrollBar1_Scroll(this, new ScrollEventArgs(ScrollEventType.ThumbPosition, Math.Min(offsetY, Math.Max(0, (int)(img.Height * zoom) - destRect.Height))));
                // Scaled points are rebuilt last, so marquee snapping matches the new zoom.
                CreateScaledPoints();
                Invalidate();
            }
        }

        // event args when  mouse position over cell
        public class CellSelectedArgs : EventArgs
        {
            /// <summary>
            /// Row and column pair: from CellIdxToArray in paint mode, or from the cell's own X and
            /// Y on a right click.
            /// </summary>
            public Point cellRowCol;
            public int cellIdx;     
            public MouseButtons button;
            /// <summary>
            /// Cells the event refers to: one cell for a right click, or every brush cell in paint
            /// mode.
            /// </summary>
            public Cell[] cell;
            public bool initalise;
            public CellSelectedArgs(Point p)
            {
                this.cellRowCol = p;
            }
        }
        // fire when grid cell list initialised
        public class GridInitialiseArgs : EventArgs
        {
            /// <summary>
            /// Receives a copy of cellList made with ToArray, holding the newly created Cell
            /// objects.
            /// </summary>
            public Cell[] cell;
        }

        // cell selection delegate
        public delegate void CellSelectedHandler(object sender, CellSelectedArgs e);
        // grid initialise delegate
        public delegate void GridInitialiseHandler(object sender, GridInitialiseArgs e);

        #endregion

        // constructor, initialise grid and image
        public Map()
        {
            // Must run first, because InitaliseScrollBars and destRect read the scroll bars it
            // creates.
            InitializeComponent();
            // These are set through the fields, because the Rows, Columns and zoom setters would
            // call InitialiseGrid or read img before any image exists.
            _rows = 10;
            _columns = 10;
            _zoom = 1;
            mx = new Matrix();
            // A blank bitmap the size of CreateParams is installed so img is not null when
            // InitialiseGrid, the zoom setter or Paint read it.
            InitalizeImage(new Bitmap(this.CreateParams.Width, this.CreateParams.Height));
            InitialiseGrid();
            InitaliseScrollBars();
        }

        /// Draws current control to new image
        public Bitmap GetImage()
        {
            // Renders the image, grid dots and cell layers at 1:1 with no zoom, offset, brush
            // highlight or marquee, into a new bitmap the size of img. The caller receives the
            // bitmap.
            Bitmap tmp = new Bitmap(this.img.Width, this.img.Height);
            Graphics g = Graphics.FromImage(tmp);
            Rectangle rc = new Rectangle(new Point(0,0), tmp.Size);
            Paint(g, rc, RenderType.IMAGE);
            return tmp;
        }

        /// <summary>
        /// Places 17-pixel bars along the bottom and right edges and sets each range to the
        /// overflow of the zoomed image beyond destRect.
        /// </summary>
        void InitaliseScrollBars()
        {
            hScrollBar1.Size = new Size(this.ClientSize.Width - 17, 17);
            hScrollBar1.Location = new Point(0, this.ClientSize.Height - 17);
            if (img != null)
            {
                // Maximum is the overflow plus LargeChange, because a WinForms scroll bar's
                // user-reachable Value is Maximum - LargeChange + 1. For a 1000-pixel image at
                // zoom 1 in a 600-pixel viewport: len 400, LargeChange 40, SmallChange 20, Maximum
                // 440. With no overflow, Maximum collapses to 0.
                int len = (int)(img.Width * zoom) - destRect.Width;

                if (len <= 0)
                    hScrollBar1.Maximum = 0;
                else
                {
                    hScrollBar1.LargeChange = len / 10;
                    hScrollBar1.SmallChange = len / 20;
                    hScrollBar1.Maximum = len + hScrollBar1.LargeChange;
                }               
            }
            else
                hScrollBar1.Maximum = 0;
            hScrollBar1.Minimum = 0;

            vScrollBar1.Size = new Size(17, this.ClientSize.Height - 17);
            vScrollBar1.Location = new Point(this.ClientSize.Width - 17, 0);
            if (img != null)
            {
                int len = (int)(img.Height * zoom) - destRect.Height;

                if (len <= 0)
                    vScrollBar1.Maximum = 0;
                else
                {
                    vScrollBar1.LargeChange = len / 10;
                    vScrollBar1.SmallChange = len / 20;
                    vScrollBar1.Maximum = len + vScrollBar1.LargeChange;
                }               
            }
            else
                vScrollBar1.Maximum = 0;
            vScrollBar1.Minimum = 0;
        }

        #region Initialise Grid

        // calculate grid size and initialise each cell
        private void InitialiseGrid()
        {
            // Rows run along X here. The grid width comes from Rows, and in both loops the row
            // index i supplies the x coordinate.
            gridSize = new Size(cellSize * Rows, cellSize * Columns);

            // Derived from widths only. After scaling, the grid height is
            // cellSize*Columns*gridScale, which may differ from the image height.
            gridScale = ((float)img.Size.Width) / gridSize.Width;
            imgScale = ((float)gridSize.Width) / img.Size.Width;

            // One point per cell corner, e.g. 121 for a 10x10 grid. Points are stored with j
            // changing fastest, so the index is i*(Columns+1)+j.
            int length = ((Rows + 1) * (Columns + 1));
            pointList = new PointF[length];

            int idx = 0;
            for (int i = 0; i <= Rows; i++)
            {
                for (int j = 0; j <= Columns; j++)
                {
                    pointList[idx].X = cellSize * i;
                    pointList[idx].Y = cellSize * j;
                    idx++;
                }
            }
            // Must follow the gridScale update above, since the scaled points depend on it.
            CreateScaledPoints();

            // Cells are stored in the same order as the lattice, at index i*Columns+j; with 10
            // columns, cell (2,3) sits at 23. CellIdxToArray, ArrayToCellIdx and SelectCell all
            // rely on this layout.
            cellList = new Cell[(Rows * Columns)];
     
            int cellIdx = 0;
            for (int i = 0; i < Rows; i++)
            {
                for (int j = 0; j < Columns; j++)
                {
                    int x = i*cellSize;
                    int y = j*cellSize;
                    Rectangle rc = new Rectangle(x, y, cellSize, cellSize);
                    Cell cell = new Cell(rc, i, j);
                    cellList[cellIdx++] = cell;
                }
            }
            if (GridInitialiseEvent != null)
            {
                GridInitialiseArgs a = new GridInitialiseArgs();
                a.cell = cellList.ToArray();
                GridInitialiseEvent(this, a);
            }

            // trigger redraw
            this.Invalidate();

        }
        #endregion

        #region Render Functions
        // draw all points in the grid
        private void DrawGrid(Graphics g)
        {
            // Each corner is drawn as a 4x4 square centred on the point, in the grid-unit space
            // Paint sets up inside its container.
            foreach (PointF p in pointList)
            {
                g.FillRectangle(brush, p.X - 2, p.Y - 2, 4, 4);
            }
        }

        // called when new image loaded to clear pointlist, initialise image scroll bars ets
        public void InitalizeImage(Bitmap bmp)
        {
            // maximum size is array size the size of the image - then divided by grid size
            // this is so we cannot scroll the grid beyond the image boundaries
            img = bmp;
            // gridScale depends on the new image width, so the grid is rebuilt before the scroll
            // ranges are recomputed from the new size.
            InitialiseGrid();
            InitaliseScrollBars();
            this.Invalidate();
        }
        #endregion

        #region Point helper functions

  
        // helper funtion to get array index from point matrix coordinates
        private int GetPointXY(int X, int Y)
        {
            // Each Y step skips a block of Columns+1 points. With 10 columns, (3,2) gives 3 + 2*11
            // = 25.
            return X + (Y * (Columns + 1));
        }

        // helper function to get cell row/column from single array
        private Point CellIdxToArray(int idx)
        {
            Point p = new Point();
            // Reverses the cell layout: X = idx / Columns and Y is the remainder. Index 23 with 10
            // columns gives (2,3). Integer division truncates toward zero, so the initial
            // MouseOverCell of -1 gives (0,-1).
            p.X = idx / (_columns);
            p.Y = idx - (p.X * _columns);
            return p;
        }

        // return array index from cell index
        private int ArrayToCellIdx(int col, int row)
        {
            // Uses the same layout as cellList: col 2, row 3 with 10 columns gives 23.
            return row + (col * (Columns));
        }


        #endregion

        #region Painting


        // get point on grid from MouseEvent
        private PointF GetGridPoint(PointF pm)
        {
            // Rounds to whole pixels, then uses the integer overload.
            return GetGridPoint(Point.Round(pm));
        }

        // get point on grid from MouseEvent
        private PointF GetGridPoint(Point pm)
        {
            // Adds the scroll offset, then divides by zoom*gridScale to turn screen pixels into
            // grid units. At offset 0, zoom 2 and gridScale 2, pixel 128 maps to 32, one cell
            // width.
            pm.Offset(new Point(offsetX, offsetY));
            PointF pf = new PointF(pm.X / (zoom * gridScale), pm.Y / (zoom * gridScale));
            return pf;
        }

        /// <summary>
        /// Maps a client point to a cellList index, or returns -1 when the point falls outside the
        /// scaled grid.
        /// </summary>
        private int SelectCell(Point pm)
        {
       
            // The offset turns viewport coordinates into zoomed-image coordinates before the
            // bounds test.
            pm.Offset(new Point(offsetX, offsetY));

            // check to see we are in scroll portion
            if (pm.X > gridSize.Width * zoom * gridScale - 1 ||
                pm.X < 0)
                return -1;
            if (pm.Y > gridSize.Height * zoom * gridScale - 1 ||
              pm.Y < 0)
                return -1;
     
            // On screen a cell measures cellSize*zoom*gridScale pixels. With 32, 1 and 2 that is
            // 64, so point (130,70) gives col 2 and row 1, which is index 1 + 2*10 = 21 for 10
            // columns.
            int col = (int)(pm.X / (cellSize * zoom * gridScale));
            int idx = (int)(pm.Y / (cellSize * zoom * gridScale)) + (col * Columns);

      
            // Last range check on the computed index.
            if (idx < 0 || idx >= (Rows * Columns))
                return -1;

            return idx;
        }


        private bool findSelPoint(Point idx)
        {
            for (int i = 0; i < selPointList.Count; i++)
            {
                var n = selPointList[i];
                if (n.Equals(idx))
                    return true;
            }
            return false;
        }
   
        // calculate cartesian distance between 2 points
        private double Distance(PointF p0, PointF p1)
        {
            // Euclidean distance; the result is never negative.
            return Math.Sqrt(Math.Pow((p1.X - p0.X), 2) + Math.Pow((p1.Y - p0.Y), 2));
        }

        /// <summary>
        /// Last snapped marquee point; moves that snap to the same lattice point add no vertex.
        /// </summary>
        private PointF currentPoint;

        // return point from grid which is closest to mouse position - precaclulate scaled grid points
        private PointF GetClosestPoint(PointF pm)
        {
            // Rounds to whole pixels, then uses the integer overload.
            return GetClosestPoint(Point.Round(pm));
        }

        // return point from grid which is closest to mouse position - precaclulate scaled grid points
        private PointF GetClosestPoint(Point pm)
        {
            // Shifts the mouse by the scroll offset so it matches scalePoints, then searches
            // linearly, e.g. 121 comparisons for a 10x10 grid. The result is in zoomed-image
            // pixels, not screen pixels. Ties keep the earliest point, because the comparison is
            // strict.
            pm.Offset(new Point(offsetX, offsetY));
            PointF Pm = new PointF(pm.X, pm.Y);

            double minDistance = double.MaxValue;
            PointF fpMin = new PointF();

            foreach (PointF fp in scalePoints)
            {
                var d = Math.Abs(Distance(fp, Pm));
                if (minDistance > d)
                {
                    minDistance = d;
                    fpMin = fp;
                }
            }

            return fpMin;
        }
        // draw selection lines
        private void DrawSelection(Graphics g)
        {
            // Fewer than two vertices leaves nothing to join. The vertices are in zoomed-image
            // pixels, so Paint applies only the offset translation before calling this.
            if (selPointList.Count < 2)
                return;
            for (int i = 0; i < selPointList.Count-1; i++)
            {
                g.DrawLine(pen, selPointList[i], selPointList[i + 1]);
            }
            g.DrawLine(pen, selPointList[0], selPointList[0]);
        }

        private void HighlightCell(Cell c)
        {
            // The cell rectangle in grid units is scaled by gridScale and zoom, then shifted by
            // the scroll offset. Because the scales are prepended, the shift applies after
            // scaling, and only that screen area is invalidated.
            if (c != null)
            {
                Region reg = new Region(c.rect);
                Matrix mx = new Matrix();
                mx.Translate(-offsetX, -offsetY, MatrixOrder.Append);
                mx.Scale(gridScale, gridScale);
                mx.Scale(zoom, zoom);
                reg.Transform(mx);
                this.Invalidate(reg);
            }
        }

        // save grid cell point coordinates scaled by zoom and gridScale
        // new point list stored in scalePoints
        private void CreateScaledPoints()
        {
            // pointList is null only before the first InitialiseGrid. No offset is applied here;
            // GetClosestPoint adds the offset to the mouse position instead.
            if (this.pointList != null)
            {
                scalePoints = (PointF[])pointList.Clone();
                Matrix mx = new Matrix();
                mx.Scale(gridScale, gridScale);
                mx.Scale(zoom, zoom);
                mx.TransformPoints(scalePoints);
            }
        }

#endregion

        #region Mouse&KeyEvents
        // mouse right button: clear selection marquee
        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            switch (mode)
            {
                case selectMode.PAINT: break;
              
                // A right click in marquee mode empties the vertex lists, so the drawn marquee
                // disappears on the repaint.
                case selectMode.MARQUEE:
                    if (e.Button == MouseButtons.Right)
                    {
                        pl.Clear();
                        plType.Clear();
                        selPointList.Clear();
                        Invalidate();
                    }
                    break;
            }
        }


        // treat middle mouse down as pan operation
        // mouse right button: paint single cell; unpaint all if in paint mode
        // mouse left down: select marquee
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            switch (e.Button)
            {
                case MouseButtons.Left:
                    switch (mode)
                    {
                        case selectMode.PAINT:
                            // Reports the brush cells last computed by OnMouseMove, with the row
                            // and column of MouseOverCell. Before any move, the list is empty and
                            // the row/column is (0,-1).
                            CellSelectedArgs cl = new CellSelectedArgs(CellIdxToArray(this.MouseOverCell));
                            cl.cell = highlightedCellList.ToArray();
                            cl.button = e.Button;
                            CellSelectedEvent?.Invoke(this, cl);
                            break;
                        case selectMode.MARQUEE:
                            if (e.Button != MouseButtons.Left)
                                break;
                            // Begins a new figure in the marquee path.
                            gp.StartFigure();
                            break;

                    }
                    break;
                // middle button press: initiate pan
                case MouseButtons.Middle:
                    // Saves the start point and current mode; while in PAN, OnMouseMove scrolls
                    // instead of painting or drawing a marquee.
                    previousMousePoisition = e.Location;
                    previousMode = mode;
                    mode = selectMode.PAN;
                    break;
                // right mouse button: single cell selection fires paint/unpaint
                case MouseButtons.Right:
                    // Hit-tests the press point directly in every mode and reports just that cell.
                    // The row/column built from MouseOverCell is then replaced by the cell's own X
                    // and Y.
                    int cellIdx = SelectCell(e.Location);
                    if (cellIdx < 0)
                        break;
                    CellSelectedArgs cs = new CellSelectedArgs(CellIdxToArray(this.MouseOverCell));
                    cs.cell = new[] { cellList[cellIdx] };
                    cs.cellRowCol = new Point(cellList[cellIdx].X, cellList[cellIdx].Y);
                    cs.button = e.Button;
                    CellSelectedEvent?.Invoke(this, cs);
                    break;
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            switch (e.Button)
            {
                case MouseButtons.Left:
                    // Only a left release in marquee mode finishes a marquee.
                    if (mode != selectMode.MARQUEE || e.Button != MouseButtons.Left) break;

                    // The marquee is kept only if its last snapped point equals the first, meaning
                    // the user returned to the start corner. Exact comparison works because both
                    // points come from scalePoints. Otherwise all vertex data and the path are
                    // cleared.
                    if (pl.Count > 0 && pl[0] == pl[pl.Count - 1])
                        gp.CloseFigure();
                    else
                    {
                     
                        pl.Clear();
                        plType.Clear();
                        selPointList.Clear();

                        gp.Reset();
                        this.Invalidate();
                    }
                    break;
                case MouseButtons.Middle:
                    // Leaves pan mode by restoring the mode saved on the middle press.
                    mode = previousMode;
                    break;
            }

        }
        // mouse down: marquee point select at mouse position; paint cell at mouse position
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            switch (mode)
            {
                // set point on marquee being drawn
                case selectMode.MARQUEE:
              
                    // Vertices are added only while the left button is held; each move snaps to
                    // the nearest lattice point.
                    if (e.Button == MouseButtons.Left)
                    {
                        PointF pf = this.GetClosestPoint(new Point(e.X, e.Y));
                        if (pf != currentPoint)
                        {
                            currentPoint = pf;
                            selPointList.Add(pf);
                          
                            pl.Add(pf);
                            if (plType.Count() == 0)
                                plType.Add((byte)PathPointType.Line);
                            else
                                plType.Add((byte)PathPointType.Line);
                            // The path is rebuilt from the full lists each time a vertex is added.
                            gp = new GraphicsPath(pl.ToArray(), plType.ToArray());
                            Invalidate();
                        }
                    }
                    break;

                // paint mode: if mouse within a cell then paint
                case selectMode.PAINT:

                    // Off the grid the result is -1; nothing changes then, so the last highlight
                    // stays.
                    int idx = SelectCell(e.Location);
                        
                    // check for movement off current cell
                    if (idx != this.MouseOverCell && idx>=0)
                    {
                        highlightedCellList.Clear();
               
                        // Starts as the hovered cell's rectangle in grid units.
                        Region pd =new Region(cellList[idx].rect);
                        PointF pdCentre = cellList[idx].Centre;

                        // recalculate highlight region 
                        // if brush size > 1 create highlight region containing all cells within distance brushSize in multiples of cellSize
                        
                        if (brushSize > 1)
                        {
                            // Every cell is tested. For brushSize 2 and cellSize 32 the radius is
                            // 64: side neighbours at 32 and diagonals at about 45 pass, cells two
                            // away at exactly 64 fail, which gives a 3x3 block.
                            foreach (Cell lp in cellList)
                            {
                               if (Math.Abs(Distance(lp.Centre, pdCentre)) < (brushSize * cellSize))
                               {
                                  // if first added cell then initialise region   
                                   if (highlightedCellList.Count == 0)
                                       pd = new Region(lp.rect);
                                   else
                                       pd.Union(lp.rect);
                                    // The hovered cell passes the distance test itself, so it is
                                    // always in the list.
                                    highlightedCellList.Add(lp);
                                }
                            }
                        }
                        else
                        {
                            highlightedCellList.Add(cellList[idx]);
                        }

                        // cr keeps only the new highlight, in grid units, to become
                        // lastPaintRegion; pd is widened so a single invalidation repaints both
                        // old and new.
                        Region cr = pd.Clone();
                        pd.Union(lastPaintRegion);

                        // Maps grid units to the screen: scaled by gridScale and zoom, then
                        // shifted by the scroll offset.
                        Matrix mx = new Matrix();
                        mx.Translate(-offsetX, -offsetY, MatrixOrder.Append);
                        mx.Scale(gridScale, gridScale);
                        mx.Scale(zoom, zoom);
                        // update
                        pd.Transform(mx);

                        lastPaintRegion = cr;

                        // Raised on every change of hovered cell. button carries whatever is held,
                        // which may be None while just hovering.
                        CellSelectedArgs cs = new CellSelectedArgs(CellIdxToArray(idx));
                        cs.cell = highlightedCellList.ToArray();
                        cs.button = e.Button;
                        CellSelectedEvent?.Invoke(this, cs);

                        // redraw painted region plus old region to clear old highlights
                        this.Invalidate(pd);

                        // Updated last, so the next move compares against this cell.
                        this.MouseOverCell = idx;
                    }

                    break;
                // scroll both horizontal and vertical by difference between current and previous mouse positions
                case selectMode.PAN:
  
                    if (this.mode == selectMode.PAN)
                    {
                        // Dragging right by 10 pixels lowers the offset by 10. A value is applied
                        // only when strictly between Minimum and Maximum, so a drag past either
                        // end is ignored rather than clamped.
                        int HMove = -((e.X - previousMousePoisition.X)) + hScrollBar1.Value;
                        if (HMove < hScrollBar1.Maximum && HMove > hScrollBar1.Minimum)
                            hScrollBar1_Scroll(this, new ScrollEventArgs(ScrollEventType.ThumbPosition, HMove));
                        
                        int VMove = -((e.Y - previousMousePoisition.Y)) + vScrollBar1.Value;                       
                        if (VMove < vScrollBar1.Maximum && VMove > vScrollBar1.Minimum)
                            vScrollBar1_Scroll(this, new ScrollEventArgs(ScrollEventType.ThumbPosition, VMove));
                        
                        // Stored even when no scroll was applied, so the next step measures from
                        // here.
                        previousMousePoisition = e.Location;
                    }
                    break;
            }

        }
        #endregion

        #region Paint Functions

        protected override void OnClientSizeChanged(EventArgs e)
        {
            base.OnClientSizeChanged(e);
            // A resize repositions the bars and recomputes their ranges; the offsets themselves
            // are not re-clamped here.
            InitaliseScrollBars();
            this.Invalidate();
        }


        // draw image, grid points, unpainted 
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // The clip rectangle of the paint event is used as the draw area.
            Paint(e.Graphics, e.ClipRectangle, RenderType.ONPAINT);
        }

        /// <summary>
        /// Draws in stages: the image under zoom and offset, then grid dots and cells in grid units
        /// inside a container, then, for screen paints only, the highlights and the marquee.
        /// </summary>
        private void Paint(Graphics g, Rectangle e, RenderType rt = RenderType.ONPAINT)
        {
            // get rectangle defining available draw area
            RectangleF drawArea = e;
            Region cr = new Region(drawArea);

            float z = 1;
            int ox = 0;
            int oy = 0;

            // Screen paints clip out the scroll bar strips and use the current zoom and offset.
            // Other render types keep zoom 1 with no offset, which GetImage relies on.
            if (rt == RenderType.ONPAINT)
            {
                drawArea.Width -= vScrollBar1.Width;
                drawArea.Height -= hScrollBar1.Height;

                Rectangle vrc = new Rectangle(vScrollBar1.Left, vScrollBar1.Top, vScrollBar1.Width, ClientSize.Height);
                Rectangle hrc = new Rectangle(hScrollBar1.Left, hScrollBar1.Top, ClientSize.Width, hScrollBar1.Height);

                cr.Exclude(vrc);
                cr.Exclude(hrc);

                z = zoom;
                ox = offsetX;
                oy = offsetY;
            }


            // Scaling comes first and the offset translation is appended. At zoom 2 and offset
            // (100,0), image pixel 80 lands at screen x 60.
            mx.Reset();
            mx.Scale(z, z);
            mx.Translate(-ox, -oy, MatrixOrder.Append);
            g.SetClip(cr, CombineMode.Replace);
            cr.Dispose();
            g.Transform = mx;

            Rectangle imgRectangle = new Rectangle(new Point(0, 0), img.Size);
            // The full image is drawn at its own pixel size; any enlargement comes from the
            // transform.
            g.DrawImage(img, imgRectangle, imgRectangle, GraphicsUnit.Pixel);

            // set up image->grid scale transform
            GraphicsContainer gc = g.BeginContainer();
            // Inside the container this gridScale transform combines with the outer zoom and
            // offset, so cell rectangles in grid units land on the image.
            mx.Reset();
            mx.Scale(gridScale, gridScale);
            g.Transform = mx;

            // draw grid
            if (this.DisplayGrid)
            {
                DrawGrid(g);
            }
       
            // Every cell is drawn with the current Layer, for both render types.
            foreach (Cell c in cellList)
                c.Draw(g, this.Layer);

            // Highlights appear only on screen, so GetImage output has no brush cursor.
            if (rt == RenderType.ONPAINT)
                foreach (Cell c in highlightedCellList)
                    c.Highlight(g);

            // Restores the outer zoom and offset transform.
            g.EndContainer(gc);

            if (rt == RenderType.ONPAINT)
            {
                // Marquee vertices already include zoom, since they come from scalePoints, so only
                // the scroll offset is applied.
                using (Matrix t = new Matrix(1, 0, 0, 1, -ox, -oy)) g.Transform = t;
                DrawSelection(g);
            }
        }

        #endregion

        #region Scrollbars

        // set the offset so image knows where to start drawing to the ScrollBars change value
        private void hScrollBar1_Scroll(object sender, ScrollEventArgs e)
        {
            // Sets the offset, which repaints, and keeps the bar's Value in step. Zoom and panning
            // also call this directly, and they must pass values within the bar's range, because
            // ScrollBar.Value throws otherwise.
            offsetX = e.NewValue;
            hScrollBar1.Value = e.NewValue;
        }


        private void vScrollBar1_Scroll(object sender, ScrollEventArgs e)
        {
            // Vertical counterpart of the horizontal handler.
            offsetY = e.NewValue;
            vScrollBar1.Value = e.NewValue;
        }

        #endregion

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            // Each wheel event changes zoom by 0.1 whatever the Delta size. The setter clamps the
            // result; zoom stays anchored at the image origin, so the offsets are only clamped,
            // not moved toward the cursor.
            if (e.Delta > 0)
                zoom += 0.1f;
            else
                zoom -= 0.1f;

            InitaliseScrollBars();

        }
    }
    // define wind flag, arrow direction and barbs data supplied by wind speed tail length
    public static class WindFlag
    {

        /// <summary>
        /// Lengths are in the flag's own small coordinate space. The shaft runs 0.8 units from y
        /// -0.3 to y 0.5.
        /// </summary>
        private static float shortTailLength = 0.2f;
            
        private static float longTailLength= 0.4F;
        private static float dirArrowLength = 0.8F;

        /// <summary>
        /// Top end of the shaft, where the first barb slot starts.
        /// </summary>
        private static PointF beginPoint = new PointF(0, -0.3f);
        private static PointF endPoint = new PointF(beginPoint.X, beginPoint.Y + dirArrowLength);


        /// <summary>
        /// A short barb goes 0.2 along x and 0.075 toward negative y from beginPoint; a long barb
        /// goes 0.4 and 0.15. Both have a slope of 0.375, so they are parallel and the long one is
        /// twice as long.
        /// </summary>
        private static PointF[] shortTail7 = {beginPoint, new PointF(beginPoint.X + shortTailLength, beginPoint.Y - 0.075f)};
        private static PointF[] longTail7 = {beginPoint,  new PointF(beginPoint.X + longTailLength,beginPoint.Y-0.15f)};


        /// <summary>
        /// The later arrays hold the same two barbs, moved 0.15 further along the shaft per slot;
        /// the static constructor fills them in order.
        /// </summary>
        private static PointF[] shortTail13;
        private static PointF[] longTail13;

        private static PointF[] shortTail23;
        private static PointF[] longTail23;

        private static PointF[] shortTail33;
        private static PointF[] longTail33;

        private static PointF[] shortTail43;
        private static PointF[] longTail43;

        private static PointF[] shortTail53;
        private static PointF[] longTail53;

        private static PointF[] shortTail63;
        private static PointF[] longTail63;
            
        private static PointF[] shortTail73;
        private static PointF[] longTail73;

        /// <summary>
        /// Each triangle joins the base of one slot, the long-barb tip of the next slot and that
        /// next slot's base.
        /// </summary>
        static PointF[] Triangle1 = new PointF[3];
        static PointF[] Triangle2 = new PointF[3];
        static PointF[] Triangle3 = new PointF[3];

        /// <summary>
        /// A single path shared by every CreateFlag call and reset at the start of each one, so a
        /// path returned earlier changes on the next call.
        /// </summary>
        static GraphicsPath gp = new GraphicsPath();

   
        static WindFlag()
        {
            Matrix m = new Matrix();
            // Each slot is a clone of the previous slot moved by this 0.15 translation, so the
            // offsets build up.
            m.Translate(0.0F, 0.15f);

            shortTail13 = (PointF[])shortTail7.Clone();
            longTail13 = (PointF[])longTail7.Clone();
            m.TransformPoints(shortTail13);
            m.TransformPoints(longTail13);

            shortTail23 = (PointF[])shortTail13.Clone();
            longTail23 = (PointF[])longTail13.Clone();
            m.TransformPoints(shortTail23);
            m.TransformPoints(longTail23);

            shortTail33 = (PointF[])shortTail23.Clone();
            longTail33 = (PointF[])longTail23.Clone();
            m.TransformPoints(shortTail33);
            m.TransformPoints(longTail33);

            shortTail43 = (PointF[])shortTail33.Clone();
            longTail43 = (PointF[])longTail33.Clone();
            m.TransformPoints(shortTail43);
            m.TransformPoints(longTail43);

            shortTail53 = (PointF[])shortTail43.Clone();
            longTail53 = (PointF[])longTail43.Clone();
            m.TransformPoints(shortTail53);
            m.TransformPoints(longTail53);

            shortTail63 = (PointF[])shortTail53.Clone();
            longTail63 = (PointF[])longTail53.Clone();
            m.TransformPoints(shortTail63);
            m.TransformPoints(longTail63);

            shortTail73 = (PointF[])shortTail63.Clone();
            longTail73 = (PointF[])longTail63.Clone();
            m.TransformPoints(shortTail73);
            m.TransformPoints(longTail73);

            // Triangle1 spans slots 0 and 1, Triangle2 slots 1 and 2, and Triangle3 slots 2 and 3.
            Triangle1[0] = longTail7[0];
            Triangle1[1] = longTail13[1];
            Triangle1[2] = longTail13[0];

            Triangle2[0] = longTail13[0];
            Triangle2[1] = longTail23[1];
            Triangle2[2] = longTail23[0];

            Triangle3[0] = longTail23[0];
            Triangle3[1] = longTail33[1];
            Triangle3[2] = longTail33[0];
            
            
        }


        // fill in path with points depending on wind speed
        public static GraphicsPath CreateFlag(float Speed)
        {
            // Resets the shared path, then adds the shaft as its own figure.
            gp.Reset();          
            gp.AddLine(beginPoint, endPoint);
            gp.CloseFigure();

            // First slot: a short barb up to 7, a long barb above 7 up to 47, and nothing above
            // 47, where Triangle1 covers it. At speed 20, slots 0 and 1 get long barbs; at 25,
            // slot 2 also gets a short one.
            if (Speed <= 7)
                gp.AddLine(shortTail7[0], shortTail7[1]);
            else if (Speed <= 47)
                gp.AddLine(longTail7[0], longTail7[1]);

            gp.CloseFigure();

            if (Speed > 13)
            {
                if (Speed <= 17)
                    gp.AddLine(shortTail13[0], shortTail13[1]);
                else if (Speed <= 47)
                    gp.AddLine(longTail13[0], longTail13[1]);
                

                gp.CloseFigure();
            }

            if (Speed > 23)
            {
                // Above 47 barbs begin again after the triangle. At speed 60 only slot 2 gets a
                // long barb (above 57), giving one triangle and one barb.
                if (Speed <= 27)
                    gp.AddLine(shortTail23[0], shortTail23[1]);
                else if(Speed> 53 &&  Speed<= 97)
                {
                    if(Speed <= 57)
                        gp.AddLine(shortTail23[0], shortTail23[1]);
                    else
                        gp.AddLine(longTail23[0], longTail23[1]);
                }
                else if (Speed <= 47)
                    gp.AddLine(longTail23[0], longTail23[1]);
              
                gp.CloseFigure();
            }

            if (Speed > 33)
            {
                // The extra bands above 103 serve flags that already carry two triangles.
                if (Speed <= 37)
                    gp.AddLine(shortTail33[0], shortTail33[1]);
                else if(Speed> 63 &&  Speed<=97)
                { 
                    if(Speed <= 67)
                        gp.AddLine(shortTail33[0], shortTail33[1]);
                    else
                        gp.AddLine(longTail33[0], longTail33[1]);
                }
                else if (Speed > 103 && Speed <= 147)
                {
                    if (Speed <= 107)
                        gp.AddLine(shortTail33[0], shortTail33[1]);
                    else
                        gp.AddLine(longTail33[0], longTail33[1]);
                }
                else if (Speed <= 47)
                    gp.AddLine(longTail33[0], longTail33[1]);
                
                gp.CloseFigure();
            }

            if (Speed > 43)
            {
                if (Speed <= 47)
                    gp.AddLine(shortTail43[0], shortTail43[1]);
                else if(Speed> 73 &&  Speed<=97)
                {
                    if(Speed <= 77)
                        gp.AddLine(shortTail43[0], shortTail43[1]);
                    else
                        gp.AddLine(longTail43[0], longTail43[1]);
                }
                else if (Speed > 113 && Speed <= 147)
                {
                    if (Speed <= 117)
                        gp.AddLine(shortTail43[0], shortTail43[1]);
                    else
                        gp.AddLine(longTail43[0], longTail43[1]);
                }
               
                gp.CloseFigure();
            }

            if (Speed > 83)
            {
                // At speed 100 none of the barb branches match in any slot, so the flag has two
                // triangles and no barbs.
                if (Speed <= 87)
                    gp.AddLine(shortTail53[0], shortTail53[1]);
                else if (Speed > 123 && Speed <= 147)
                {
                    if(Speed <= 127)
                        gp.AddLine(shortTail53[0], shortTail53[1]);
                    else
                        gp.AddLine(longTail53[0], longTail53[1]);
                }
                else if (Speed <= 97)
                    gp.AddLine(longTail53[0], longTail53[1]);
            }

            gp.CloseFigure();

            if (Speed > 93)
            {
                if (Speed <= 97)
                    gp.AddLine(shortTail63[0], shortTail63[1]);
                else if (Speed > 133 && Speed <= 147)
                {
                    if (Speed <= 137)
                        gp.AddLine(shortTail63[0], shortTail63[1]);
                    else
                        gp.AddLine(longTail63[0], longTail63[1]);
                }
            }

            gp.CloseFigure();

            // The last slot gets a short barb only for speeds above 143 up to 147.
            if (Speed > 143 && Speed <= 147) 
                gp.AddLine(shortTail73[0], shortTail73[1]);
             
            gp.CloseFigure();

            // Triangles accumulate: one above 47, two above 97 and three above 147.
            if (Speed > 47)
            {
                gp.AddPolygon(Triangle1);
                gp.CloseFigure();
            }

            if (Speed > 97)
            {
                gp.AddPolygon(Triangle2);
                gp.CloseFigure();
            }
            if (Speed > 147)
            {
                gp.AddPolygon(Triangle3);
                gp.CloseFigure();
            }

            // Returns the shared static path, not a copy.
            return gp;
        }
    }
}
