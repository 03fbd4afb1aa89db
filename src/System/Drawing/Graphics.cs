/*
 * Wraps a native GL drawing surface handle (m_how) and forwards drawing, text, image and clipping
 * calls to GL, converting pens, brushes, rectangles and strings into the native RC, CLR and BRO
 * forms. Instances come from FromImage, which borrows an image's surface, or from FromHdc, which
 * creates a surface that this Graphics owns and destroys in Dispose or the finalizer. Most draw
 * and fill calls pass a GL failure to MISC.HandleAr only when AppDomain.CompatVersion.Major is
 * above 1, so under major version 1 those statuses are dropped. DrawLines, DrawPolygon,
 * FillPolygon, MeasureString, the Clip setter, the hdc calls and the Dpi properties check every
 * time.
 */
using System;
using Microsoft.AGL.Common;
using Microsoft.AGL.Drawing;
using System.Drawing.Text;

namespace System.Drawing
{
/* Interior of Graphics
 * This corresponds to System.Drawing.Graphics
 */
    public sealed class Graphics : MarshalByRefObject, IDisposable
    {
        /// <summary>
        /// Native surface handle passed as the first argument to the GL drawing calls; Dispose sets
        /// it to zero once it has been destroyed.
        /// </summary>
        internal IntPtr m_how;
        /// <summary>
        /// True when this Graphics owns m_how and must destroy it. FromImage passes false, so the
        /// image keeps its surface; FromHdc passes true.
        /// </summary>
        private Boolean m_fFreeOw;

#region Private Methods
        internal Graphics(IntPtr how, Boolean fFree)
        {
            m_how = how;
            m_fFreeOw = fFree;
        }

        /// <summary>
        /// Shared by all DrawString overloads: draws s inside rc with the given AGL_DTFLAGS. A
        /// TextureBrush is rejected, and a null string draws nothing and raises no error. The brush
        /// colour goes to GL.Text by reference, alongside a CLR built from (false, 0).
        /// </summary>
        private void _DrawStr(String s, Font font, Brush brush, ref RC rc, AGL_DTFLAGS format)
        {
            if (brush is TextureBrush)
                throw new NotSupportedException();
            if (s != null)
            {
                PAL_ERROR palerr;
                Color bg = brush.m_color;
                CLR tx = new CLR(false, 0);

                palerr = GL.Text(m_how, font.m_htx, s, s.Length, ref rc, ref bg.m_clr, ref tx, (UInt32)format);
                if (AppDomain.CompatVersion.Major > 1)
                    MISC.HandleAr(palerr);
            }
        }

#endregion
#region Creation and Device Context
        /// <summary>
        /// The new Graphics shares the image's surface handle without owning it, so disposing it
        /// never destroys the image's surface.
        /// </summary>
        public static Graphics FromImage(Image image)
        {
            return new Graphics(image.m_how, false);
        }

        /// <summary>
        /// A zero hdc throws ArgumentNullException before GL is called. On success, the surface GL
        /// creates for the hdc is owned by the returned Graphics and is destroyed on Dispose.
        /// </summary>
        public static Graphics FromHdc(IntPtr hdc)
        {
            if (hdc == IntPtr.Zero)
                throw new ArgumentNullException();

            IntPtr how;
            MISC.HandleAr(GL.CreateFromHdc(hdc, out how));
            return new Graphics(how, true);
        }

        /// <summary>
        /// Asks GL for a device context for this surface; ReleaseHdc takes the value returned here,
        /// together with m_how.
        /// </summary>
        public IntPtr GetHdc()
        {
            IntPtr hdc;
            MISC.HandleAr(GL.GetHdc(m_how, out hdc));
            return hdc;
        }

        public void ReleaseHdc(IntPtr hdc)
        {
            MISC.HandleAr(GL.ReleaseHdc(m_how, hdc));
        }
#endregion
#region IDisposable
        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        ~Graphics()
        {
            Dispose(false);
        }
        /// <summary>
        /// Only an owning Graphics destroys its surface. Zeroing m_how afterwards makes a second
        /// Dispose call do nothing.
        /// </summary>
        private void Dispose(bool disposing)
        {
            if (m_fFreeOw)
            {
                if (m_how != IntPtr.Zero)
                {
                    GL.Destroy(m_how);
                    m_how = IntPtr.Zero;
                }
            }
        }
#endregion
#region Drawing Methods
#region Line Drawing

        /// <summary>
        /// Outlines are one pixel larger than the size passed, because RC.FromXYWH gets width + 1
        /// and height + 1. For example, (10, 10, 5, 5) frames an RC 6 by 6, while FillRectangle
        /// with the same numbers covers an RC 5 by 5. The pen width is converted to Int32 and the
        /// dash style is passed through.
        /// </summary>
        public void DrawRectangle(Pen pen, Int32 x, Int32 y, Int32 width, Int32 height)
        {
            PAL_ERROR palerr;
            RC rc = RC.FromXYWH(x, y, width + 1, height + 1);
            Color clr = pen.m_color;

            palerr = GL.FrameRect(m_how, ref rc, ref clr.m_clr, (Int32)pen.m_width, pen.m_dashstyle);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }

        public void DrawRectangle(Pen pen, Rectangle rect)
        {
            DrawRectangle(pen, rect.m_x, rect.m_y, rect.m_cx, rect.m_cy);
        }

        /// <summary>
        /// Has the same one-pixel growth as DrawRectangle: the ellipse is framed inside an RC of
        /// width + 1 by height + 1.
        /// </summary>
        public void DrawEllipse(Pen pen, Int32 x, Int32 y, Int32 width, Int32 height)
        {
            PAL_ERROR palerr;
            RC rc = RC.FromXYWH(x, y, width + 1, height + 1);
            Color clr = pen.m_color;

            palerr = GL.FrameEllipse(m_how, ref rc, ref clr.m_clr, (Int32)pen.m_width, pen.m_dashstyle);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }

        public void DrawEllipse(Pen pen, Rectangle rect)
        {
            DrawEllipse(pen, rect.m_x, rect.m_y, rect.m_cx, rect.m_cy);
        }

        public void DrawLine(Pen pen, Int32 x1, Int32 y1, Int32 x2, Int32 y2)
        {
            PAL_ERROR palerr;
            Color clr = pen.m_color;

            palerr = GL.Line(m_how, x1, y1, x2, y2, ref clr.m_clr, (Int32)pen.m_width, pen.m_dashstyle);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }

        /// <summary>
        /// A null pen or points array throws ArgumentNullException. The whole array goes to
        /// GL.Lines with its length, and unlike DrawLine the result is always checked.
        /// </summary>
        public void DrawLines(Pen pen, Point[] points)
        {
            if (pen == null)
                throw new ArgumentNullException();

            if (points == null)
                throw new ArgumentNullException();

            PAL_ERROR    palerr;
            Color clr = pen.m_color;

            palerr = GL.Lines(m_how, points, points.Length, ref clr.m_clr, (Int32)pen.m_width, pen.m_dashstyle);
            MISC.HandleAr(palerr);
        }

        /// <summary>
        /// Frames the closed polygon through all points with GL.FramePoly and always checks the
        /// result.
        /// </summary>
        public void DrawPolygon(Pen pen, Point[] points)
        {
            Color clr = pen.m_color;
            PAL_ERROR palerr = GL.FramePoly(m_how, points, points.Length, ref clr.m_clr, (Int32)pen.m_width, pen.m_dashstyle);
            MISC.HandleAr(palerr);
        }

#endregion
#region Fill Methods

        /// <summary>
        /// The brush is packed into a BRO from its type, its colour and, if it has an image, that
        /// image's surface handle (IntPtr.Zero otherwise). Unlike DrawRectangle, the size is used
        /// exactly as given.
        /// </summary>
        public void FillRectangle(Brush brush, Int32 x, Int32 y, Int32 width, Int32 height)
        {
            PAL_ERROR palerr;
            RC rc = RC.FromXYWH(x, y, width, height);
            BRO bro = new BRO(brush.m_brt, brush.m_color.m_clr, brush.m_img != null ? brush.m_img.m_how : IntPtr.Zero);

            palerr = GL.FillRect(m_how, ref rc, ref bro);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }

        public void FillRectangle(Brush brush, Rectangle rect)
        {
            FillRectangle(brush, rect.m_x, rect.m_y, rect.m_cx, rect.m_cy);
        }

        public void FillEllipse(Brush brush, Rectangle rect)
        {
            FillEllipse(brush, rect.m_x, rect.m_y, rect.m_cx, rect.m_cy);
        }
        /// <summary>
        /// Fills the ellipse bounded by exactly width by height, with the brush packed the same way
        /// as in FillRectangle.
        /// </summary>
        public void FillEllipse(Brush brush, Int32 x, Int32 y, Int32 width, Int32 height)
        {
            PAL_ERROR palerr;
            RC rc = RC.FromXYWH(x, y, width, height);
            BRO bro = new BRO(brush.m_brt, brush.m_color.m_clr, brush.m_img != null ? brush.m_img.m_how : IntPtr.Zero);

            palerr = GL.FillEllipse(m_how, ref rc, ref bro);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }

        /// <summary>
        /// An infinite region is not passed to GL. Instead, a 64000-square rectangle from (-32000,
        /// -32000) to (32000, 32000) is filled through FillRectangle. Other regions go to
        /// GL.FillRegion through their m_hrn handle.
        /// </summary>
        public void FillRegion(Brush brush, Region region)
        {
            PAL_ERROR palerr;
            BRO bro = new BRO(brush.m_brt, brush.m_color.m_clr, brush.m_img != null ? brush.m_img.m_how : IntPtr.Zero);

            if (region.IsInfinite(this))
            {
                FillRectangle(brush, new Rectangle(-32000, -32000, 64000, 64000));
                return;
            }

            palerr = GL.FillRegion(m_how, region.m_hrn, ref bro);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }


        /// <summary>
        /// Fills the polygon through points with the packed brush and always checks the GL result.
        /// </summary>
        public void FillPolygon(Brush brush, Point[] points)
        {
            PAL_ERROR palerr;
            BRO bro = new BRO(brush.m_brt, brush.m_color.m_clr, brush.m_img != null ? brush.m_img.m_how : IntPtr.Zero);

            palerr = GL.FillPoly(m_how, points, points.Length, ref bro);
            MISC.HandleAr(palerr);
        }
#endregion
#region CText Methods
        //
        // Various overlaods for DrawString
        //
        public void DrawString(String s, Font font, Brush brush, Single x, Single y)
        {
            // The Int32 casts truncate the float position, so (3.7, 9.2) anchors the text at (3,
            // 9). WORDBREAK and NOPREFIX are fixed for the overloads without a StringFormat.
            RC rc;

            // 32000 is the max of an RC 
            rc = RC.FromXYWH((Int32)x, (Int32)y, 32000, 32000);
		   	_DrawStr(s, font, brush, ref rc, AGL_DTFLAGS.WORDBREAK | AGL_DTFLAGS.NOPREFIX );
        }

        public void DrawString(String s, Font font, Brush brush, RectangleF layoutRectangle)
        {
            RC rc;

            // Each float is truncated on its own, so (0.5, 0.5, 10.9, 10.9) becomes RC (0, 0, 10,
            // 10).
            rc = RC.FromXYWH((Int32)layoutRectangle.Left, (Int32)layoutRectangle.Top, (Int32)layoutRectangle.Width, (Int32)layoutRectangle.Height);
            _DrawStr(s, font, brush, ref rc, AGL_DTFLAGS.WORDBREAK | AGL_DTFLAGS.NOPREFIX );
        }

        public void DrawString(String s, Font font, Brush brush, Single x, Single y, StringFormat format)
        {
            RC rc;

            // For LineAlignment Center, y moves up by 10000, half of the 20000 height, so the
            // point falls at the rectangle's vertical middle. For Far it moves up by 20000, so the
            // point becomes the bottom edge. Near leaves y as the top edge.
            StringAlignment sa = format.LineAlignment;

            switch (sa)
            {
            case StringAlignment.Center: y -= 10000;       break;
            case StringAlignment.Far:    y -= 20000;       break;
            }

            // The same shift is applied horizontally from Alignment. For example, x = 100 with Far
            // gives a rectangle from -19900 to 100, so its right edge lands on x.
            sa = format.Alignment;
            switch (sa)
            {
            case StringAlignment.Center: x -= 10000; break;
            case StringAlignment.Far: x -= 20000; break;
            }
            rc = RC.FromXYWH((Int32)x, (Int32)y, 20000, 20000);
            // format.m_flags is passed unchanged; only the placement of the rectangle comes from
            // the two alignment properties.
            _DrawStr(s, font, brush, ref rc, format.m_flags);
        }

        public void DrawString(String s, Font font, Brush brush, RectangleF layoutRectangle, StringFormat format)
        {
            RC rc;

            // Here the rectangle is used as given, and format.m_flags alone goes to GL.
            rc = RC.FromXYWH((Int32)layoutRectangle.Left, (Int32)layoutRectangle.Top, (Int32)layoutRectangle.Width, (Int32)layoutRectangle.Height);
            _DrawStr(s, font, brush, ref rc, format.m_flags);
        }

        //
        // Measure the drawing extent of a string, in a specified font
        //
        public SizeF MeasureString(String text, Font font)
        {
            PAL_ERROR palerr;
            Int32 cx, cy;
            // A null text is measured with length 0. The pixel extent returned by GL is converted
            // to a SizeF.
            palerr = GL.GetTextMetrics(m_how, font.m_htx, text, text != null ? text.Length : 0, out cx, out cy);
            MISC.HandleAr(palerr);
            return new SizeF((Single)cx, (Single)cy);
        }
#endregion
#region Draw Graphics Miscellaneous

        //
        // Draw icon
        //
        public void DrawIcon(Icon icon, Int32 x, Int32 y)
        {
            PAL_ERROR palerr;

			// Draws the icon's native handle with its corner at (x, y); no size is passed.
			palerr = GL.Icon(m_how, icon.m_hicn, x, y);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }

#endregion
#region Draw Image
//
// Draw an image at a position where it won't be stretched
//
        public void DrawImage(Image image, Int32 x, Int32 y)
        {
            PAL_ERROR palerr;
            // The source is the whole image and the destination is the same size at (x, y), so the
            // copy is 1:1 without stretching.
            RC rcSrc = RC.FromXYWH(0, 0, image.m_cx, image.m_cy);
            RC rcDst = RC.FromXYWH(x, y, image.m_cx, image.m_cy);

            palerr = GL.Blt(m_how, image.m_how, ref rcSrc, ref rcDst, 0, AGL_BLT.COPY);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }

        public void DrawImage(Image image, Int32 x, Int32 y, Rectangle srcRect, GraphicsUnit srcUnit)
        {
            PAL_ERROR palerr;
            RC rcSrc = RC.FromRect(srcRect);
            // The destination takes srcRect's size, so the chosen part of the image is copied
            // unscaled to (x, y).
            RC rcDst = RC.FromXYWH(x, y, srcRect.m_cx, srcRect.m_cy);

            palerr = GL.Blt(m_how, image.m_how, ref rcSrc, ref rcDst, 0, AGL_BLT.COPY);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);

        }

        public void DrawImage(Image image, Rectangle destRect, Rectangle srcRect, GraphicsUnit srcUnit)
        {
            PAL_ERROR palerr;
            RC rcSrc = RC.FromRect(srcRect);
            // Source and destination rectangles may differ in size; GL.Blt receives both as given.
            RC rcDst = RC.FromRect(destRect);

            palerr = GL.Blt(m_how, image.m_how, ref rcSrc, ref rcDst, 0, AGL_BLT.COPY);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }

        public void DrawImage(Image image, Rectangle destRect, Int32 srcX, Int32 srcY, Int32 srcWidth, Int32 srcHeight, GraphicsUnit srcUnit, System.Drawing.Imaging.ImageAttributes imageAttr)
        {
            PAL_ERROR            palerr;
            RC rcSrc = RC.FromXYWH(srcX, srcY, srcWidth, srcHeight);
            RC rcDst = RC.FromRect(destRect);
            // When imageAttr.m_fKey is set, the blit uses AGL_BLT.TRANSPARENT with the colour key
            // as ARGB. Otherwise the flag value is 0.
            Color c = imageAttr.m_colorKey;
            palerr = GL.Blt(m_how, image.m_how, ref rcSrc, ref rcDst, c.ToArgb(), imageAttr.m_fKey ? AGL_BLT.TRANSPARENT : 0);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }
#endregion
#endregion
#region Properties
//
// Clear the surface with the supplied color
//
        public void Clear(Color color)
        {
            // Clears by filling with a new SolidBrush over a rectangle spanning -32767 to 32768 on
            // both axes. The result therefore follows FillRectangle's error rule.
            Rectangle rect = new Rectangle(-32767, -32767, 65535, 65535);
            FillRectangle(new SolidBrush(color), rect);
        }

        public Region Clip
        {
            get
            {
                // Builds a new Region from the surface handle each time the property is read.
                return new Region(m_how);
            }
            set
            {
                PAL_ERROR palerr;

                // An infinite region clears clipping by passing IntPtr.Zero; any other region is
                // applied through its m_hrn handle.
                if (!value.m_fInfinite)
                {
                    palerr = GL.SetClip(m_how, value.m_hrn);
                }
                else
                {
                    palerr = GL.SetClip(m_how, IntPtr.Zero);
                }
                MISC.HandleAr(palerr);

            }
        }

        /// <summary>
        /// Makes the same GL.SetClip(m_how, IntPtr.Zero) call that the Clip setter uses for
        /// infinite regions, but checks its failure only above compat major version 1.
        /// </summary>
        public void ResetClip()
        {
            PAL_ERROR palerr;
            palerr = GL.SetClip(m_how, IntPtr.Zero);
            if (AppDomain.CompatVersion.Major > 1)
                MISC.HandleAr(palerr);
        }

        //
        // Return the bounding rectangle for the current clip
        //
        public RectangleF ClipBounds
        {
            get
            {
                // Reading Clip creates a fresh Region, which GetBounds then measures against this
                // surface.
                return Clip.GetBounds(this);
            }
        }

        //
        // Return the pixels/inch of this graphics surface
        //
        public Single DpiX
        {
            get
            {
                PAL_ERROR            palerr;
                Int32            x, y;
                // GL.GetDpi takes no surface handle, so both properties report the same values for
                // every Graphics. Each property queries both axes and keeps one.
                palerr = GL.GetDpi(out x, out y);
                MISC.HandleAr(palerr);
                return (Single)x;
            }
        }

        public Single DpiY
        {
            get
            {
                PAL_ERROR            palerr;
                Int32            x, y;
                palerr = GL.GetDpi(out x, out y);
                MISC.HandleAr(palerr);
                return (Single)y;
            }
        }

#endregion
    }
}
