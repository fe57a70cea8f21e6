/*
 * Draws a round dial whose needle shows Level within Minimum..Maximum over a sweep of Angle
 * degrees, and lets a left-button drag set Level from the pointer position. OnPaint and
 * ComputeLevel each derive the same dial square from the control size: half the smaller side minus
 * a 4-pixel margin, with OnPaint also insetting by the range indicator width. The mouse handlers
 * share mEditing: a left press inside the dial starts a drag, moves recompute Level, and any
 * button release ends it. Setters of Minimum, Maximum, Level, Intervals and Angle raise Changed,
 * while the appearance setters only repaint.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SOLDERA.Controls
{
	/// <summary>
	/// Raised through OnChanged whenever one of the value properties is assigned, even when the new
	/// value equals the old one.
	/// </summary>
	public delegate void ChangedEventHandler (Object sender, EventArgs e);
	/// <summary>
	/// Chooses where the level text sits along the bottom edge when ShowLevel is on.
	/// </summary>
	public enum TextAlign {
		Center,
		Left,
		Right
	}
	public class DialControl : Control
	{
		int mMinimum;
		int mMaximum;
		int mLevel;
		/// <summary>
		/// Number of steps the range is split into when dragging; ComputeLevel turns it into a step
		/// size of Range / mIntervals, at least 1.
		/// </summary>
		int mIntervals;
		/// <summary>
		/// True only between a left press inside the dial and the next mouse release; it gates
		/// OnMouseMove and flips the bevel shading in OnPaint.
		/// </summary>
		bool mEditing;
		bool mShowLevel;
		BorderStyle mBorderStyle;
		Color mDialColor;
		Color mNeedleColor;
		int mDialHeight;
		int mNeedleWidth;
		string mTextFormat;
		/// <summary>
		/// Total sweep of the scale in degrees, centred on straight up, so the default 270 leaves a
		/// 90-degree gap at the bottom.
		/// </summary>
		float mAngle = 270;
		TextAlign mTextAlign;
		bool mRangeIndicator;
		int mRangeIndicatorWidth;
		Color mRangeIndicatorColor;
		Color mRangeOutIndicatorColor;
		int mNeedleLength;
		public event ChangedEventHandler Changed;

		/// <summary>
		/// Defaults are written straight into the fields, so no clamping runs and Changed is not
		/// raised during construction.
		/// </summary>
		public DialControl ()
		{
			InitializeComponent();
			mTextFormat = "";
			mMinimum = 0;
			mMaximum = 100;
			mLevel = 50;
			mIntervals = 360;
			mShowLevel = false;
			mEditing = false;
			mBorderStyle = BorderStyle.Fixed3D;
			mDialColor = SystemColors.ControlDark;
			mNeedleColor = SystemColors.ControlText;
			mDialHeight = 1;
			mNeedleWidth = 2;
			mNeedleLength = 100;
			mTextAlign = TextAlign.Center;
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing ) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#region Component Designer generated code

		private Container components = null;
		private void InitializeComponent ()
		{
			Name = "DialControl";
			Size = new System.Drawing.Size(224, 192);
		}
		#endregion

		/// <summary>
		/// Changing the bounds does not re-clamp the current Level; Level is clamped only when it
		/// is assigned.
		/// </summary>
		public int Minimum {
			get { return mMinimum; }
			set {
				mMinimum = value;
				Invalidate();
				OnChanged(EventArgs.Empty);
			}
		}

		public int Maximum {
			get { return mMaximum; }
			set {
				mMaximum = value;
				Invalidate();
				OnChanged(EventArgs.Empty);
			}
		}

		/// <summary>
		/// The maximum is applied before the minimum, so if Minimum exceeds Maximum any value ends
		/// up as Minimum.
		/// </summary>
		public int Level {
			get { return mLevel; }
			set {
				if (value > mMaximum) value = mMaximum;
				if (value < mMinimum) value = mMinimum;
				mLevel = value;
				Invalidate();
				OnChanged(EventArgs.Empty);
			}
		}

		public int Intervals {
			get { return mIntervals; }
			set {
				if (value < 1) value = 1;
				mIntervals = value;
				Invalidate();
				OnChanged(EventArgs.Empty);
			}
		}

		public float Angle {
			get { return mAngle; }
			set {
				if (value < 1) value = 1;
				if (value > 360) value = 360;
				mAngle = value;
				Invalidate();
				OnChanged(EventArgs.Empty);
			}
		}

		public bool ShowLevel {
			get { return mShowLevel; }
			set {
				mShowLevel = value;
				Invalidate();
			}
		}

		protected override void OnPaint (System.Windows.Forms.PaintEventArgs pe)
		{
			// Integer division halves the size before the float conversion; for 224x192 with no
			// indicator this gives radius 92, and the dial square starts at (4, 4) with side 184.
			// center_x and center_y are the square's top-left corner, not its centre.
			float radius_x = Size.Width/2 - 4 - mRangeIndicatorWidth;
			float radius_y = Size.Height/2 - 4 - mRangeIndicatorWidth;
			float center_x = 4 + mRangeIndicatorWidth;
			float center_y = 4 + mRangeIndicatorWidth;
			if (radius_x < 4) radius_x = 4;
			if (radius_y < 4) radius_y = 4;
			float radius = radius_x;
			if (radius_y < radius) radius = radius_y;

			if (ShowLevel) {
				string text = Text;
				SizeF text_size = pe.Graphics.MeasureString(text, Font, Size.Width);
				Rectangle all;
				// The text box is placed on the bottom edge, one text-height tall; for Center and
				// Right its left edge is shifted by the free width or half of it.
				if (TextAlign == TextAlign.Center) {
					all = new Rectangle((int)(Size.Width - text_size.Width)/2, (int)(Size.Height - text_size.Height),
					                          Size.Width, (int)text_size.Height);
				} else if (TextAlign == TextAlign.Left) {
					all = new Rectangle(0, (int)(Size.Height - text_size.Height),
					                          Size.Width, (int)text_size.Height);
				} else {
					all = new Rectangle((int)(Size.Width - text_size.Width), (int)(Size.Height - text_size.Height),
					                          Size.Width, (int)text_size.Height);
				}
				pe.Graphics.DrawString(text, Font, new SolidBrush(ForeColor), all);
			}

			pe.Graphics.FillEllipse(new SolidBrush(mDialColor), center_x, center_y, radius*2, radius*2);

			// Needle angle is proportional to Level within the range; with defaults, Level 50
			// gives 270 / 100 * 50 = 135 degrees.
			float angle = 0;
			if (mLevel-mMinimum != 0)
				angle = mAngle/(mMaximum - mMinimum)*(mLevel - mMinimum);

			// Rotating by angle + (180 - mAngle/2) turns the downward needle so Minimum sits at
			// the lower left and the midpoint straight up: 135 + 45 = 180 for the default level.
			pe.Graphics.TranslateTransform(radius + center_x,
			                               radius + center_y);
			pe.Graphics.RotateTransform(angle + (180 - mAngle/2));

			Pen needle = new Pen(mNeedleColor, mNeedleWidth);
			// NeedleLength is a percentage of the radius: the line runs from radius*(1 -
			// length/100) below the origin out to the rim, so 100 starts it at the centre.
			pe.Graphics.DrawLine(needle, 0, radius - radius*mNeedleLength/100, 0, radius);

			// The transforms are undone in reverse order so the arcs and border below are drawn in
			// untransformed control coordinates.
			pe.Graphics.RotateTransform(-(angle + (180 - mAngle/2)));
			pe.Graphics.TranslateTransform(-(radius + center_x),
			                               -(radius + center_y));

			Pen pen_dark = new Pen(SystemColors.ControlDarkDark, mDialHeight);
			Pen pen_light = new Pen(SystemColors.ControlLightLight, mDialHeight);

			if (mRangeIndicator) {
				// GDI+ measures arc angles clockwise from the positive x-axis, so 270 is straight
				// up; this arc covers the dial sweep and the next one covers the remaining 360 -
				// mAngle degrees.
				pe.Graphics.DrawArc(new Pen(mRangeIndicatorColor, RangeIndicatorWidth), center_x - mDialHeight - 1, center_y - mDialHeight - 1,
				                    (radius + mDialHeight + 1)*2, (radius + mDialHeight + 1)*2,
				                    270 - mAngle/2, mAngle);
				pe.Graphics.DrawArc(new Pen(mRangeOutIndicatorColor, RangeIndicatorWidth), center_x - mDialHeight - 1, center_y - mDialHeight - 1,
				                    (radius + mDialHeight + 1)*2, (radius + mDialHeight + 1)*2,
				                    270 + mAngle/2, 360 - mAngle);
				pe.Graphics.DrawArc(pen_light, center_x - mDialHeight - mRangeIndicatorWidth - 1, center_y - mDialHeight - mRangeIndicatorWidth - 1,
				                    (radius + mDialHeight + mRangeIndicatorWidth + 1)*2, (radius + mDialHeight + mRangeIndicatorWidth + 1)*2,
				                    -45, 180);
				pe.Graphics.DrawArc(pen_dark, center_x - mDialHeight - mRangeIndicatorWidth - 1, center_y - mDialHeight - mRangeIndicatorWidth - 1,
				                    (radius + mDialHeight + mRangeIndicatorWidth + 1)*2, (radius + mDialHeight + mRangeIndicatorWidth + 1)*2,
				                    -225, 180);
			}
							
			// While dragging or disabled the light and dark halves of the rim are swapped, so the
			// dial looks pressed instead of raised.
			if (mEditing || !Enabled) {
				pe.Graphics.DrawArc(pen_light, center_x, center_y, radius*2, radius*2, -45, 180);
				pe.Graphics.DrawArc(pen_dark, center_x, center_y, radius*2, radius*2, -225, 180);
			} else {
				pe.Graphics.DrawArc(pen_dark, center_x, center_y, radius*2, radius*2, -45, 180);
				pe.Graphics.DrawArc(pen_light, center_x, center_y, radius*2, radius*2, -225, 180);
			}
			// BorderStyle.None matches no case and draws no border.
			switch (mBorderStyle) {
				case BorderStyle.Fixed3D:
					ControlPaint.DrawBorder3D(pe.Graphics, 0, 0, Width, Height, Border3DStyle.Sunken);
					break;
				case BorderStyle.FixedSingle:
					ControlPaint.DrawBorder3D(pe.Graphics, 0, 0, Width, Height, Border3DStyle.Flat);
					break;
			}
		}

		protected override void OnSizeChanged (EventArgs e)
		{
			base.OnSizeChanged(e);
			Invalidate();
		}

		protected override void OnMouseDown (MouseEventArgs e)
		{
			base.OnMouseDown (e);
			if (e.Button == MouseButtons.Left) {
				// Same dial layout as ComputeLevel uses; the hit rectangle spans the dial square
				// plus its 4-pixel margin on each side.
				float radius_x = Size.Width/2 - 4;
				float radius_y = Size.Height/2 - 4;
				float center_x = 4;
				float center_y = 4;
				if (radius_x < 4) radius_x = 4;
				if (radius_y < 4) radius_y = 4;
				float radius = radius_x;
				if (radius_y < radius) radius = radius_y;

				Rectangle area = new Rectangle(0, 0, (int)((radius + center_x)*2), (int)((radius + center_y)*2));
				if (area.Contains(e.X, e.Y)) {
					mEditing = true;
					// Assigning through Level clamps the result and raises Changed.
					Level = ComputeLevel(e.X, e.Y);
					Invalidate();
				}
			}
		}

		protected override void OnMouseMove (MouseEventArgs e)
		{
			base.OnMouseMove (e);
			if (mEditing) {
				Level = ComputeLevel(e.X, e.Y);
			}
		}

		/// <summary>
		/// Ends the drag for any button so a later move no longer changes Level, and repaints to
		/// restore the raised bevel.
		/// </summary>
		protected override void OnMouseUp (MouseEventArgs e)
		{
			base.OnMouseUp (e);
			mEditing = false;
			Invalidate();
		}

		/// <summary>
		/// Turns a pointer position into a level: it finds the compass angle from the dial centre
		/// (0 up, 90 right, 180 down, 270 left), shifts it so Minimum is 0, then walks the range in
		/// steps until a step's angle passes the pointer.
		/// </summary>
		int ComputeLevel(int x, int y) {
			double radius_x = Size.Width/2 - 4;
			double radius_y = Size.Height/2 - 4;
			double center_x = 4;
			double center_y = 4;
			if (radius_x < 4) radius_x = 4;
			if (radius_y < 4) radius_y = 4;
			double radius = radius_x;
			if (radius_y < radius) radius = radius_y;
			double center_xx = radius + center_x;
			double center_yy = radius + center_y;
			double angle = 0;
			double dx;
			double dy;
			double distance;
			dx = Math.Abs(x - (int)center_xx);
			dy = Math.Abs(y - (int)center_yy);
			distance = Math.Sqrt(dx*dx + dy*dy);
			// Each quadrant uses the arctangent of the ratio whose denominator is non-zero there,
			// so no branch divides by zero.
			if (x > center_xx) {
				if (y < center_yy) {
					angle = Math.Atan(dx/dy)*180/Math.PI;
				} else {
					if (y > center_yy) {
						angle = Math.Atan(dy/dx)*180/Math.PI + 90;
					} else {
						angle = 90;
					}
				}
			} else if (x < center_xx) {
				if (y < center_yy) {
					angle = Math.Atan(dy/dx)*180/Math.PI + 270;
				} else {
					if (y > center_yy) {
						angle = Math.Atan(dx/dy)*180/Math.PI + 180;
					} else {
						angle = 270;
					}
				}
			} else {
				if (y < center_yy) {
					angle = 0;
				} else {
					if (y > center_yy) {
						angle = 180;
					} else {
						// A pointer exactly on the centre has no direction, so the level stays as
						// it is.
						return mLevel;
					}
				}
			}
			if (angle < 0) angle = 0;
			// Adding half the sweep moves Minimum to 0; with the default sweep a pointer at 225
			// degrees (lower left) becomes 0 and one straight up becomes 135.
			angle = (angle + mAngle/2)%360;
			// Angles in the gap go to the nearer end: the gap's midpoint is mAngle + 180 -
			// mAngle/2, 315 for the default, so straight down returns Maximum.
			if (angle > mAngle) {
				if (angle > mAngle + (180 - mAngle/2)) {
					return mMinimum;
				} else {
					return mMaximum;
				}
			}
			// With defaults 100 / 360 truncates to 0, so the step becomes 1.
			int range = Range / mIntervals;
			if (range < 1) range = 1;
			double angle_interval;
			int i = mMinimum;
			// Returns the first step whose angle exceeds the pointer angle, or the first step at
			// or above Maximum; pointer angle 135 gives 51. A result past Maximum is clamped by
			// the Level setter.
			while (i < mMaximum) {
				angle_interval = mAngle/(mMaximum-mMinimum)*(i-mMinimum);
				if (angle_interval > angle) break;
				i += range;
			}
			return i;
		}

		protected virtual void OnChanged (EventArgs e)
		{
			if (Changed != null)
				Changed (this, e);
		}

		/// <summary>
		/// Hides Control.Text with a read-only level string; a TextFormat such as "{0}%" yields
		/// "50%", and an invalid format falls back to the plain number.
		/// </summary>
		public new string Text {
			get {
				try {
					return (mTextFormat != "")? String.Format(mTextFormat, Level) : Level.ToString();
				} catch (FormatException) {
					return Level.ToString();
				}
			}
		}

		public string TextFormat {
			get { return mTextFormat; }
			set {
				mTextFormat = value;
				Invalidate();
			}
		}

		public BorderStyle BorderStyle {
			get { return mBorderStyle; }
			set {
				mBorderStyle = value;
				Invalidate();
			}
		}

		public Color DialColor {
			get { return mDialColor; }
			set {
				mDialColor = value;
				Invalidate();
			}
		}

		public Color NeedleColor {
			get { return mNeedleColor; }
			set {
				mNeedleColor = value;
				Invalidate();
			}
		}

		public int DialHeight {
			get { return mDialHeight; }
			set {
				if (value < 1) value = 1;
				if (value > 10) value = 10;
				mDialHeight = value;
				Invalidate();
			}
		}

		public int NeedleWidth {
			get { return mNeedleWidth; }
			set {
				if (value < 1) value = 1;
				if (value > 10) value = 10;
				mNeedleWidth = value;
				Invalidate();
			}
		}

		/// <summary>
		/// Span of values, used to derive the drag step size.
		/// </summary>
		int Range {
			get { return mMaximum-mMinimum; }
		}

		public TextAlign TextAlign {
			get { return mTextAlign; }
			set {
				mTextAlign = value;
				Invalidate();
			}
		}

		public bool RangeIndicator {
			get { return mRangeIndicator; }
			set {
				mRangeIndicator = value;
				Invalidate();
			}
		}

		public int RangeIndicatorWidth {
			get { return mRangeIndicatorWidth; }
			set {
				if (value < 1) value = 1;
				if (value > 10) value = 10;
				mRangeIndicatorWidth = value;
				Invalidate();
			}
		}

		/// <summary>
		/// Percentage of the radius the needle covers, clamped to 1..100.
		/// </summary>
		public int NeedleLength {
			get { return mNeedleLength; }
			set {
				if (value < 1) value = 1;
				if (value > 100) value = 100;
				mNeedleLength = value;
				Invalidate();
			}
		}

		public Color RangeIndicatorColor {
			get { return mRangeIndicatorColor; }
			set {
				mRangeIndicatorColor = value;
				Invalidate();
			}
		}

		public Color RangeOutIndicatorColor {
			get { return mRangeOutIndicatorColor; }
			set {
				mRangeOutIndicatorColor = value;
				Invalidate();
			}
		}
	}
}
