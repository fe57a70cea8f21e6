/*
 * Represents one square of a map grid that holds weather values for its area and paints one of
 * them at a time onto a Graphics surface. Each range-checked setter keeps its value inside fixed
 * bounds by ignoring out-of-range input. Draw picks a layer, fills the cell rectangle with a
 * translucent colour and writes the value in its centre, or, for wind, draws a rotated flag shape.
 * The brushes, pen and text format are static and shared by every cell, so opacity and pen changes
 * affect all cells. Dispose releases the per-cell font and the shared fill brush.
 */
using System.Windows.Forms;
using System;
using System.Drawing.Drawing2D;
using System.Drawing;

namespace MapControl
{
    public class Cell : IDisposable
    {
        /// <summary>
        /// Multiplier from kilometres to feet, used only for the fogend upper bound: 60 × 3279.98 =
        /// 196798.8.
        /// </summary>
        private static float KM_TO_FT = 3279.98f;

        /// <summary>
        /// Cell edge length in pixels, used by the wind layer to place and scale its flag; public
        /// and static, so a change applies to all cells.
        /// </summary>
        public static int _size = 32;
        /// <summary>
        /// Alpha (0–255) for the fill brushes; 32 gives a mostly transparent tint.
        /// </summary>
        static int _opacity = 32;

        private RectangleF _rect;
        private Bitmap _bmp;

        private int _X;
        private int _Y;

        private float _temperature = 0.0f;
        public WeatherType weatherType;
        private float _pressure;
        private float _windDirection = 230f;
        private float _windSpeed = 10f;
        private float _cbase = 3000f;
        private int _cdensity = 0;
        private float _csize = 0f;
        private int _hastower = 0;
        private int _hasShower = 0;
        private float _fogend = 0f;
        private string strfogend;
        private float _fogz = 0f;

        public Color TypeColour = Color.LightBlue;
        public Color TemperatureColour = Color.LightBlue;
        public Color PressureColour = Color.LightBlue;
        public Color WindSpeedColour = Color.LightBlue;
        public Color CBaseColour = Color.LightBlue;
        public Color CDensityColour = Color.LightBlue;
        public Color CSizeColour = Color.LightBlue;
        public Color HasTowerColour = Color.LightBlue;
        public Color HasShowerColour = Color.LightBlue;
        public Color FogEndColour = Color.LightBlue;
        public Color FogZColour = Color.LightBlue;

        private Font f = new Font(FontFamily.GenericSansSerif, 8, System.Drawing.FontStyle.Bold);

        private static Pen pen;
        private static Brush brush;
        private static Brush selectedBrush;
        private static Brush textBrush;

        private static StringFormat centreFormat;

        /// <summary>
        /// Setting this rebuilds the shared fill brush and the selection brush with the new alpha;
        /// the per-layer brushes created in Draw also read it.
        /// </summary>
        public static int opacity
        {
            set
            {
                _opacity = value;
                brush = new SolidBrush(Color.FromArgb(_opacity, Color.Red));
                selectedBrush = new SolidBrush(Color.FromArgb(opacity, Color.Blue));
            }
            get { return _opacity; }
        }


        public RectangleF rect
        {
            set { _rect = value; }
            get { return _rect; }
        }

        public Bitmap bmp
        {
            set { _bmp = value; }
            get { return _bmp; }
        }

        public int X
        {
            get { return _X; }
        }

        public int Y
        {
            get { return _Y; }
        }

        /// <summary>
        /// Out-of-range values are dropped without error and the previous value stays, e.g. setting
        /// 45 leaves temperature unchanged; the other range-checked setters below follow the same
        /// rule.
        /// </summary>
        public float temperature
        {
            set {  if (value >= -20f && value <= 40f) { _temperature = value; } }
            get { return _temperature; }
        }

        public float pressure
        {
            set { if (value >= 950f && value <= 1060f) { _pressure = value; } }
            get { return _pressure; }
        }

        public float windDirection
        {
            set { if (value >= 0f && value < 360f) { _windDirection = value; } }
            get { return _windDirection; }
        }

        public float windSpeed
        {
            set { if (value >= 0f && value <= 200f) { _windSpeed = value; } }
            get { return _windSpeed; }
        }

        public float cbase
        {
            set { if (value >= 0f && value <= 9999f) { _cbase = value; } }
            get { return _cbase; }
        }

        public int cdensity
        {
            set { if (value >= 0 && value <= 13)  { _cdensity = value; } }
            get { return _cdensity; }
        }

        public float csize
        {
            set { if (value >= 0f && value <= 13f) { _csize = value; } }
            get { return _csize; }
        }

        /// <summary>
        /// Treated as a 0/1 flag; any other integer is ignored.
        /// </summary>
        public int hastower
        {
            set { if (value >= 0 && value <= 1) { _hastower = value; } }
            get { return _hastower; }
        }

        public int hasshower
        {
            set { if (value >= 0 && value <= 1) { _hasShower = value; } }
            get { return _hasShower; }
        }
        // 60km in feet
        public float fogend
        {
            set { if (value >= 0f && value <= 60.0f * KM_TO_FT) { _fogend = value; } }
            get { return _fogend; }
        }

        public float fogz
        {
            set { if (value >= 0f && value <= 9999f) { _fogz = value; } }
            get { return _fogz; }
        }

        /// <summary>
        /// Midpoint of rect, e.g. a rect at (64, 32) of size 32×32 gives (80, 48).
        /// </summary>
        public PointF Centre
        {
            get
            {
                return new PointF(rect.X + rect.Width / 2, rect.Y + rect.Height / 2);
            }
        }

        /// <summary>
        /// X and Y are stored apart from the rectangle and cannot be changed later; the integer
        /// Rectangle is converted to RectangleF on assignment.
        /// </summary>
        public Cell(Rectangle r, int X, int Y)
        {
            rect = r;
            _X = X;
            _Y = Y;
        }

        /// <summary>
        /// Runs once before Cell is first used, creating the shared drawing objects with the
        /// initial opacity of 32.
        /// </summary>
        static Cell()
        {
            centreFormat = new StringFormat();
            centreFormat.LineAlignment = StringAlignment.Center;
            centreFormat.Alignment = StringAlignment.Center;

            brush = new SolidBrush(Color.FromArgb(opacity, Color.Red));
            selectedBrush = new SolidBrush(Color.FromArgb(opacity, Color.Aqua));
            textBrush = new SolidBrush(Color.Azure);
            pen = new Pen(Color.Green);
        }

        /// <summary>
        /// The shared brush is disposed first, and each case replaces it with one in that layer's
        /// colour, so the brush from the previous call is released before a new one is made.
        /// </summary>
        public void Draw(Graphics g, DisplayLayer layer)
        {
            brush.Dispose();
            switch (layer)
            {
                // Weather Type display
                case DisplayLayer.TYPE:
                    brush = new SolidBrush(Color.FromArgb(opacity, TypeColour));
                    g.FillRectangle(brush, _rect);
                    // Only the first character of the weather type's name is shown.
                    g.DrawString(weatherType.ToString().Substring(0, 1), f, textBrush, _rect, centreFormat);
                    break;
                // Temperature field display
                case DisplayLayer.TEMPERATURE:
                    brush = new SolidBrush(Color.FromArgb(opacity, TemperatureColour));
                    g.FillRectangle(brush, _rect);
                    g.DrawString(_temperature.ToString(), f, textBrush, _rect, centreFormat);
                    break;
                // Pressure Display
                case DisplayLayer.PRESSURE:
                    brush = new SolidBrush(Color.FromArgb(opacity, PressureColour));
                    g.FillRectangle(brush, _rect);
                    g.DrawString(_pressure.ToString(), f, textBrush, _rect, centreFormat);
                    break;
                // WIND Display
                case DisplayLayer.WIND:
                    brush = new SolidBrush(Color.FromArgb(opacity, WindSpeedColour));
                    SolidBrush textBrush2 = new SolidBrush(Color.Black);
                    g.FillRectangle(brush, _rect);
                    GraphicsPath flag = WindFlag.CreateFlag(_windSpeed);
                    // Translate, Rotate and Scale prepend by default, so flag points are scaled by
                    // _size first, then rotated clockwise on screen by the wind direction in
                    // degrees, then moved to the cell centre; a point (0.5, 0) becomes (16, 0),
                    // then (0, 16) at 90°, then is offset by the centre.
                    Matrix m = new Matrix();
                    // _size / 2 is integer division (32 → 16); this matches Centre when rect is
                    // _size pixels square.
                    m.Translate(rect.X + _size / 2, rect.Y + _size / 2);
                    m.Rotate(_windDirection);
                    m.Scale(_size, _size);
                    flag.Transform(m);
                    // The pen is shared, so this colour and width stay set for any later drawing
                    // with it.
                    pen.Color = Color.Black;
                    pen.Width = 2f;
                    g.FillPath(textBrush2, flag);
                    g.DrawPath(pen, flag);
                    textBrush2.Dispose();
                    m.Dispose();
                    break;
                // CUMBASE Display
                case DisplayLayer.CUMBASE:
                    brush = new SolidBrush(Color.FromArgb(opacity, CBaseColour));
                    g.FillRectangle(brush, _rect);
                    // The absolute value is written back into the field as well as being
                    // displayed.
                    _cbase = Math.Abs(_cbase);
                    g.DrawString(_cbase.ToString(), f, textBrush, _rect, centreFormat);
                    break;
                // CUMDENSITY Display
               case DisplayLayer.CUMDENSITY:
                    brush = new SolidBrush(Color.FromArgb(opacity, CDensityColour));
                    g.FillRectangle(brush, _rect);
                    g.DrawString(_cdensity.ToString(), f, textBrush, _rect, centreFormat);
                    break;
                // CUMSIZE Display
                case DisplayLayer.CUMSIZE:
                    brush = new SolidBrush(Color.FromArgb(opacity, CSizeColour));
                    g.FillRectangle(brush, _rect);
                    g.DrawString(_csize.ToString(), f, textBrush, _rect, centreFormat);
                    break;
                // HASTOWER Display
                case DisplayLayer.HASTOWERC:
                    brush = new SolidBrush(Color.FromArgb(opacity, HasTowerColour));
                    g.FillRectangle(brush, _rect);
                    g.DrawString(_hastower.ToString(), f, textBrush, _rect, centreFormat);
                    break;
                // HASSHOWER display
                case DisplayLayer.HASSHOWER:
                    brush = new SolidBrush(Color.FromArgb(opacity, HasShowerColour));
                    g.FillRectangle(brush, _rect);
                    g.DrawString(_hasShower.ToString(), f, textBrush, _rect, centreFormat);
                    break;
                // FOGEND display
                case DisplayLayer.FOGEND:
                    brush = new SolidBrush(Color.FromArgb(opacity, FogEndColour));
                    g.FillRectangle(brush, _rect);
                    // Values below 10 show one decimal, e.g. 3.46 gives "3.5"; larger ones are
                    // rounded to whole numbers, e.g. 123.6 gives "124". The decimal separator
                    // follows the current culture.
                    if (_fogend < 10.0f) 
                    {
                        strfogend = String.Format("{0:0.0}", Math.Round(_fogend, 1));
                    }
                    else
                    {
                        strfogend = Math.Round(_fogend, 0).ToString();
                    }
                    g.DrawString(strfogend, f, textBrush, _rect, centreFormat);
                    break;
                // FOGZ display
                case DisplayLayer.FOGZ:
                    brush = new SolidBrush(Color.FromArgb(opacity, FogZColour));
                    g.FillRectangle(brush, _rect);
                    // As with cbase, the absolute value is stored back into the field.
                    _fogz = Math.Abs(_fogz);
                    g.DrawString(_fogz.ToString(), f, textBrush, _rect, centreFormat);
                    break;
            }
        }

        /// <summary>
        /// Overlays rect with the translucent selection brush without repainting the cell, so to
        /// show over a layer it must be called after Draw.
        /// </summary>
        public void Highlight(Graphics g)
        {
            g.FillRectangle(selectedBrush, rect);
        }

        /// <summary>
        /// Releases the per-cell font and the static brush shared by all cells; a later Draw call
        /// on any cell creates a new shared brush.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                f.Dispose();
            }

            brush.Dispose();
            f.Dispose();
        }
        /// <summary>
        /// Public entry point that runs the managed-disposal path.
        /// </summary>
        public void Dispose()
        {
            Dispose(true); 
        }
    }
}
