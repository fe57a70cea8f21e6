using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using MapControl;
using SOLDERA.Controls;

static class Program
{
    // "map [picture]": a Map over the picture; moving lists the cells CellSelectedEvent raises, a left drag paints them.
    // "dial": a heading dial; its Changed event shows the level.
    [STAThread]
    static void Main(string[] args)
    {
        var form = new Form { Text = "CsExamples", ClientSize = new Size(540, 600) };
        var label = new Label { Dock = DockStyle.Bottom };
        if (args.Length > 0 && args[0] == "dial")
        {
            var dial = new DialControl { Dock = DockStyle.Fill, Minimum = 0, Maximum = 359, Angle = 360, Level = 0, ShowLevel = true };
            dial.Changed += (s, e) => label.Text = "Level: " + dial.Level;
            form.Controls.Add(dial);
        }
        else
        {
            var map = new Map { Dock = DockStyle.Fill, opacity = 96 };
            if (args.Length > 1) map.InitalizeImage(new Bitmap(args[1]));
            map.CellSelectedEvent += (s, e) =>
            {
                label.Text = e.button + " cells: " + string.Join(" ", e.cell.Select(c => c.X + "," + c.Y));
                if (e.button != MouseButtons.Left) return;
                foreach (var c in e.cell) { c.weatherType = WeatherType.INCLEMENT; c.TypeColour = Color.Red; }
                map.Invalidate();
            };
            form.Controls.Add(map);
        }
        form.Controls.Add(label);
        Application.Run(form);
    }
}
