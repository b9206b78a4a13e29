/*
 * Draws small GDI+ map marker images on transparent 32-bit ARGB bitmaps and hands them to the
 * caller, who owns and disposes them. Markers that carry free text first measure the text on a
 * throwaway bitmap and then grow the canvas to fit it. The fixed-shape markers use a 29x39 canvas
 * with a 28-pixel circle over a gray triangle whose tip marks the position. CreatPin chooses
 * between a circle split into coloured sectors and a labelled arrow pin by looking at its text. It
 * takes sector colours from FarbeErmitten and letter colours from FarbeSchrift. The class has no
 * fields, and each method disposes its Graphics before returning the bitmap.
 */
using GMap.NET;
using System;
using System.Collections.Generic;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Drawing;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows;
using System.Windows.Controls.Primitives;
using Microsoft.VisualBasic;


namespace MapControl
{
    public class PinMaker
    {


        /// <summary>
        /// Returns a round label whose diameter is at least 18 pixels and grows to the rounded text
        /// width. For example, a measured width of 30.4 gives sizePin 30 and a 31x31 bitmap.
        /// </summary>
        public System.Drawing.Image CreatePlakete(string Text)
        {
            System.Drawing.Font Font = new System.Drawing.Font("Arial", 14, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel);

            string Symbol = Text;
            // MeasureString needs a Graphics before the final bitmap size is known, so the text is
            // measured on a small temporary bitmap that is disposed right away.
            var bmptemp = new System.Drawing.Bitmap(16, 16, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
            var gtemp = System.Drawing.Graphics.FromImage(bmptemp);
            SizeF textSize = gtemp.MeasureString(Symbol, Font);
            gtemp.Dispose();
            bmptemp.Dispose();
            int sizePin = 18;
            if (textSize.Width > sizePin)
                sizePin = (int)Math.Round(textSize.Width);


            // One extra pixel each way, because the ellipse spans 0 to sizePin and its right and
            // bottom edges would otherwise fall off the bitmap.
            var bmp = new System.Drawing.Bitmap(sizePin + 1, sizePin + 1, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

            var g = System.Drawing.Graphics.FromImage(bmp);
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
            g.Clear(System.Drawing.Color.Transparent);

            g.FillEllipse(System.Drawing.Brushes.LightGoldenrodYellow, 0, 0, sizePin, sizePin);
            // Centers the text horizontally as sizePin/2 - width/2. This goes slightly negative
            // when the width was rounded down, e.g. 15 - 15.2 = -0.2. The y offset is a fixed 2
            // pixels.
            g.DrawString(Symbol, Font, System.Drawing.Brushes.Black, new System.Drawing.PointF((float)(sizePin / 2.0 - (textSize.Width / 2)), 2));

            Font.Dispose();
            g.Dispose();

            return bmp;
        }

        /// <summary>
        /// Returns a fixed 9x9 marker: four orange 3x3 corner squares, light gray outlines and a
        /// black cross through row 4 and column 4, the middle pixel of the grid.
        /// </summary>
        public System.Drawing.Image CreatePoint()
        {
            int sizePin = 9;

            var bmp = new System.Drawing.Bitmap(sizePin, sizePin, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
            var g = System.Drawing.Graphics.FromImage(bmp);

            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
            g.Clear(System.Drawing.Color.Transparent);

            g.FillRectangle(System.Drawing.Brushes.Orange, 0, 0, 3, 3);
            g.FillRectangle(System.Drawing.Brushes.Orange, 6, 0, 3, 3);
            g.FillRectangle(System.Drawing.Brushes.Orange, 0, 6, 3, 3);
            g.FillRectangle(System.Drawing.Brushes.Orange, 6, 6, 3, 3);
            g.DrawRectangle(System.Drawing.Pens.LightGray, 0, 3, 8, 5);
            g.DrawRectangle(System.Drawing.Pens.LightGray, 5, 0, 3, 8);
            g.DrawLine(System.Drawing.Pens.Black, 0, 4, 8, 4);
            g.DrawLine(System.Drawing.Pens.Black, 4, 8, 4, 0);
            g.Dispose();

            return bmp;
        }

        /// <summary>
        /// Text that is not numeric and is two or three letters from A to E becomes a circle split
        /// into one coloured sector per letter. Any other text, including numbers and letters such
        /// as F, becomes a labelled pin that points down, or up when UpPin is set.
        /// </summary>
        public System.Drawing.Image CreatPin(string Text, bool UpPin = false)
        {
            System.Drawing.Font Font = new System.Drawing.Font("Arial", 14, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel);

            System.Drawing.Bitmap bmp;
            System.Drawing.Graphics g;

            string Symbol = Text;

            bool richtungsPin = false;

            // For example, "AB" and "ACE" set richtungsPin, while "AF", "A", "ABCD" and "12" leave
            // it false.
            if (!Information.IsNumeric(Text))
            {
                if (Text.Length == 2 || Text.Length == 3)
                {
                    List<string> Klassen = new List<string>()
                    {
                        "A","B","C", "D","E"
                    };

                    if(Klassen.Contains(Text.Substring(0,1)))
                    {
                        if (Klassen.Contains(Text.Substring(1, 1)))
                        {
                            if (Text.Length ==3)
                            {
                                if (Klassen.Contains(Text.Substring(2, 1)))
                                    richtungsPin = true;
                            }
                            else
                            {
                                richtungsPin = true;
                            }

                        }
                    }

                }

            }

            if (richtungsPin)
            {
                if (Symbol.Length ==2)
                {
                    string links = Symbol.Substring(0, 1);
                    string rechts = Symbol.Substring(1);




                    // Both sector layouts share this 29x39 canvas: a 28-pixel circle at the top
                    // and a gray triangle from y 15 down to a tip at (14,38).
                    bmp = new System.Drawing.Bitmap(29, 39, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

                    g = System.Drawing.Graphics.FromImage(bmp);
                    g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
                    g.Clear(System.Drawing.Color.Transparent);

                    var pps = new System.Drawing.Point[]
                    {
                        new System.Drawing.Point(0, 15),
                        new System.Drawing.Point(28,15),
                        new System.Drawing.Point(14,38),
                    };
                    g.FillPolygon(System.Drawing.Brushes.Gray, pps);
                    g.DrawPolygon(System.Drawing.Pens.Black, pps);


                        // GDI+ angles run clockwise from the positive x axis. Starting at 270 with
                        // a 180-degree sweep fills the right half for the second letter, and
                        // starting at 90 fills the left half for the first letter.
                        g.FillPie(FarbeErmitten(rechts), 0, 0, 28, 28, 270, 180);
                        g.FillPie(FarbeErmitten(links), 0, 0, 28, 28, 90, 180);
                        g.DrawPie(System.Drawing.Pens.LightGray, 0, 0, 28, 28, 270, 180);
                        g.DrawPie(System.Drawing.Pens.LightGray, 0, 0, 28, 28, 90, 180);

                    g.DrawEllipse(System.Drawing.Pens.Black, 0, 0, 28, 28);

                   // x offsets 1 and 13 place each letter inside its own half. FarbeSchrift picks
                   // a letter colour that stays readable on that sector's colour.
                   g.DrawString(links, Font, FarbeSchrift(links), new System.Drawing.PointF(1, 3));
                    g.DrawString(rechts, Font, FarbeSchrift(rechts), new System.Drawing.PointF(13, 3));
                }
                else
                {
                    string links = Symbol.Substring(0, 1);
                    string rechts = Symbol.Substring(1, 1);
                    string mitte = Symbol.Substring(2, 1);


                    bmp = new System.Drawing.Bitmap(29, 39, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

                    g = System.Drawing.Graphics.FromImage(bmp);
                    g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
                    g.Clear(System.Drawing.Color.Transparent);

                    var pp = new System.Drawing.Point[]
                    {
                        new System.Drawing.Point(0, 15),
                        new System.Drawing.Point(28,15),
                        new System.Drawing.Point(14,38),
                    };
                    // ppm is a narrower light gray strip inside the triangle, running from x 7 to
                    // 13 at the top down to the same tip.
                    var ppm = new System.Drawing.Point[]
                    {
                        new System.Drawing.Point(7, 15),
                        new System.Drawing.Point(13,15),
                        new System.Drawing.Point(14,38),
                    };
                    g.FillPolygon(System.Drawing.Brushes.Gray, pp);
                    g.DrawPolygon(System.Drawing.Pens.Black, pp);
                    g.FillPolygon(System.Drawing.Brushes.LightGray, ppm);

                    // The third letter's colour fills the whole circle first. The two pies then
                    // cover 135 to 405 degrees, leaving the bottom wedge from 45 to 135 in the
                    // third colour. For example, "ABC" gives A dark blue on the left, B steel blue
                    // on the right and C lime green at the bottom.
                    g.FillEllipse(FarbeErmitten(mitte), 0, 0, 28, 28);
                    g.FillPie(FarbeErmitten(rechts), 0, 0, 28, 28, 270, 135);
                    g.FillPie(FarbeErmitten(links), 0, 0, 28, 28, 135, 135);
                    g.DrawPie(System.Drawing.Pens.LightGray, 0, 0, 28, 28, 270, 135);
                    g.DrawPie(System.Drawing.Pens.LightGray, 0, 0, 28, 28, 135, 135);

                    g.DrawEllipse(System.Drawing.Pens.Black, 0, 0, 28, 28);
                    var fontt = new System.Drawing.Font("Arial", 11, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel);
                    g.DrawString(links, Font, FarbeSchrift(links), new System.Drawing.PointF(1, 3));
                    g.DrawString(rechts, Font, FarbeSchrift(rechts), new System.Drawing.PointF(13, 3));
                    // The third letter uses the smaller 11-pixel font so it fits into the bottom
                    // wedge at (9,16).
                    g.DrawString(mitte, fontt, FarbeSchrift(mitte), new System.Drawing.PointF(9,16));
                }
                
                



                // Font is disposed only after either branch has finished drawing, since both
                // branches use it.
                Font.Dispose();


                g.Dispose();
                return bmp;
            }


            else
            {



                // Same measure-then-size step as CreatePlakete, but with a minimum of 24, so this
                // bitmap is at least 25x25.
                var bmptemp = new System.Drawing.Bitmap(25, 25, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
                var gtemp = System.Drawing.Graphics.FromImage(bmptemp);

                SizeF textSize = gtemp.MeasureString(Symbol, Font);
                gtemp.Dispose();
                bmptemp.Dispose();



                int sizePin = 24;
                if (textSize.Width > sizePin)
                    sizePin = (int)Math.Round(textSize.Width);


                bmp = new System.Drawing.Bitmap(sizePin + 1, sizePin + 1, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

                g = System.Drawing.Graphics.FromImage(bmp);


                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
                g.Clear(System.Drawing.Color.Transparent);
                // A nearly transparent fill (alpha 12) over a fixed 25x18 area, whatever sizePin
                // is.
                g.FillRectangle(new SolidBrush(System.Drawing.Color.FromArgb(12, 255, 128, 255)), 0, 0, 25, 18);

                if (UpPin)
                {
                    // Upward pin: a flat bottom at y = sizePin, sides rising to a third of the
                    // height, and an apex at the top middle. For sizePin 24 the points are (0,24),
                    // (24,24), (24,8), (12,0) and (0,8). Math.Round rounds halves to even, so
                    // sizePin 25 gives an apex x of 12.
                    var pp = new System.Drawing.Point[]
                    {
                        new System.Drawing.Point(0, sizePin),
                        new System.Drawing.Point(sizePin, sizePin),
                        new System.Drawing.Point(sizePin, (int) Math.Round(sizePin/3.0)),
                        new System.Drawing.Point((int) Math.Round((double) sizePin/2), 0),
                         new System.Drawing.Point(0,(int) Math.Round(sizePin/3.0)),
                        new System.Drawing.Point(0, sizePin),

                    };
                    // Only the exact text "●" gets the yellow fill. Any other text is salmon here
                    // and light green in the downward case.
                    if (Text == "●")
                    {
                        g.FillPolygon(System.Drawing.Brushes.Yellow, pp);
                   }

                    else
                    {
                        g.FillPolygon(System.Drawing.Brushes.LightSalmon, pp);
                    }
                    g.DrawPolygon(System.Drawing.Pens.Black, pp);
                }
                else
                {
                    // Downward pin: a near-flat top with one-pixel corner cuts, sides ending at
                    // two thirds of the height, and a tip at the bottom middle. For sizePin 24 the
                    // sides end at y 16 and the tip is at (12,24).
                    var pp = new System.Drawing.Point[]
                    {
                        new System.Drawing.Point(0, 1),
                        new System.Drawing.Point(1, 0),
                        new System.Drawing.Point(sizePin-1,0),
                        new System.Drawing.Point(sizePin,1),
                        new System.Drawing.Point(sizePin, (int) Math.Round(sizePin*2/3.0)),
                        new System.Drawing.Point((int) Math.Round((double) sizePin/2), sizePin),
                         new System.Drawing.Point(0,(int) Math.Round(sizePin*2/3.0)),
                        new System.Drawing.Point(0, 0),

                    };
                    if (Text == "●")
                    {
                        g.FillPolygon(System.Drawing.Brushes.Yellow, pp);

                     
                    }
                    else
                    {
                        g.FillPolygon(System.Drawing.Brushes.LightGreen, pp);

                    }
                    g.DrawPolygon(System.Drawing.Pens.Black, pp);
                }



                // The label sits at y 7 on an upward pin to clear the apex, and at y 2 on a
                // downward one. x uses the same centering as CreatePlakete.
                g.DrawString(Symbol, Font, System.Drawing.Brushes.Black, new System.Drawing.PointF((float)(sizePin / 2.0 - (textSize.Width / 2)), UpPin ? 7 : 2));



                Font.Dispose();


                g.Dispose();
                return bmp;
            }

        }

        /// <summary>
        /// Draws the same circle-over-triangle outline as the sector pins, but fills the whole
        /// circle with the given WPF colour and adds no text.
        /// </summary>
        public System.Drawing.Image CreatEndePin(System.Windows.Media.Color DFarbe)
        {
            System.Drawing.Font Font = new System.Drawing.Font("Arial", 22, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel);
            // The ConvertFromString needs "System.Drawing.Color".


            System.Drawing.Brush swatch = new System.Drawing.SolidBrush((System.Drawing.Color)new System.Drawing.ColorConverter().ConvertFromString(new BrushConverter().ConvertToString(DFarbe)));

            var bmp = new System.Drawing.Bitmap(29, 39, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

            var g = System.Drawing.Graphics.FromImage(bmp);
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
            g.Clear(System.Drawing.Color.Transparent);
            
            var pps = new System.Drawing.Point[]
            {
                        new System.Drawing.Point(0, 15),
                        new System.Drawing.Point(28,15),
                        new System.Drawing.Point(14,38),
            };
            g.FillPolygon(System.Drawing.Brushes.Gray, pps);
            g.DrawPolygon(System.Drawing.Pens.Black, pps);
            g.FillEllipse(swatch, 0, 0, 28, 28);

            g.DrawEllipse(System.Drawing.Pens.Black, 0, 0, 28, 28);

            Font.Dispose();


            g.Dispose();
            return bmp;
        }
        /// <summary>
        /// Same 29x39 outline as CreatEndePin, with a red circle and a light gray question mark in
        /// a 22-pixel font.
        /// </summary>
        public System.Drawing.Image CreatUnkownPin()
        {

            System.Drawing.Font Font = new System.Drawing.Font("Arial", 22, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel);

            var bmp = new System.Drawing.Bitmap(29, 39, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

            var g = System.Drawing.Graphics.FromImage(bmp);
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
            g.Clear(System.Drawing.Color.Transparent);

            var pps = new System.Drawing.Point[]
            {
                        new System.Drawing.Point(0, 15),
                        new System.Drawing.Point(28,15),
                        new System.Drawing.Point(14,38),
            };
            g.FillPolygon(System.Drawing.Brushes.Gray, pps);
            g.DrawPolygon(System.Drawing.Pens.Black, pps);
            g.FillEllipse(System.Drawing.Brushes.Red, 0, 0, 28, 28);

            g.DrawEllipse(System.Drawing.Pens.Black, 0, 0, 28, 28);
            g.DrawString("?", Font, System.Drawing.Brushes.LightGray, new System.Drawing.PointF(3, 3));

            Font.Dispose();


            g.Dispose();
            return bmp;
        }

        /// <summary>
        /// Returns light gray only for "A", whose sector colour from FarbeErmitten is dark blue.
        /// Every other value, including unknown ones, gets black. The returned brushes are shared
        /// static instances, so callers must not dispose them.
        /// </summary>
        private System.Drawing.Brush FarbeSchrift(string Klasse)
        {
            switch (Klasse)
            {
                case "A":
                    return System.Drawing.Brushes.LightGray;
                default:
                    return System.Drawing.Brushes.Black;
            }


        }

        /// <summary>
        /// Maps the letters A to F to fixed shared brushes and anything else to dark gray. CreatPin
        /// only reaches this method with letters A to E.
        /// </summary>
        private System.Drawing.Brush FarbeErmitten(string Klasse)
        {
            switch (Klasse)
            {
                case "A":
                    return System.Drawing.Brushes.DarkBlue;
                case "B":
                    return System.Drawing.Brushes.SteelBlue;
                case "C":
                    return System.Drawing.Brushes.LimeGreen;
                case "D":
                    return System.Drawing.Brushes.Yellow;
                case "E":
                    return System.Drawing.Brushes.Red;
                case "F":
                    return System.Drawing.Brushes.Fuchsia;

                default:
                    return System.Drawing.Brushes.DarkGray;
            }
        }
    }
}
