/*
 * Implements Image and Bitmap over a native bitmap handle kept in m_how, with width and height
 * cached in m_cx and m_cy. Constructors create, load or adopt a handle, and those that call GL
 * pass the result to HandleAr so a native failure becomes an exception; loads from files and
 * streams first gather bytes into a MemoryStream. Pixel access, saving and LockBits pass the
 * handle to GL, and Save wraps the target stream in a callback the native encoder drives. Only one
 * LockBits lock is held at a time, recorded in m_bmpdata, and Dispose releases it before
 * destroying the handle.
 */
#region Using directives

using System;
using System.Drawing;
using System.Drawing.Imaging;   // for ImageFormat

using System.IO;    // Stream
using System.Runtime.InteropServices;   // for Marshal

using Microsoft.AGL.Common;
using Microsoft.AGL.Drawing;    // for GL.

#endregion

namespace System.Drawing
{
	// Image
	public abstract class Image : MarshalByRefObject, IDisposable, ICloneable
	{
		#region Constructors

		internal Image ()
		{
			m_cx = 0;
			m_cy = 0;
		}

		#endregion Constructors

		#region Static methods

		// from a bitmap handle
		public static Bitmap FromHbitmap (IntPtr hbitmap)
		{
			PAL_ERROR ar;
			IntPtr bmp;
			int cx = 0, cy = 0;
			// Size is queried only if the handle was made; HandleAr then throws for a failure at
			// either step.
			ar = GL.CreateFromHbitmap (hbitmap, out bmp);
			if (ar >= 0)
			{
				ar = GL.GetBitmapInfo (bmp, out cx, out cy);
			}
			MISC.HandleAr(ar);
			return new Bitmap(bmp, cx, cy);
		}

		#endregion Static methods

		#region Methods

		// clone
		public object Clone ()
		{
			return new Bitmap(this);
		}

		// destructor
		~Image ()
		{
			Dispose(false);
		}

		#endregion Methods

		#region Properties

		// Width
		public int Width
		{
			get { return m_cx; }
		}
		// Height
		public int Height
		{
			get { return m_cy; }
		}
		// Size
		public Size Size
		{
			get { return new Size(m_cx, m_cy); }
		}

		#endregion Properties

		#region Dispose

		// Dispose
		public virtual void Dispose ()
		{
			Dispose(true);
			GC.SuppressFinalize (this);
		}

		protected virtual void Dispose (bool disposing)
		{
			// Clearing m_how afterwards makes later Dispose calls, including the finalizer's, do
			// nothing.
			if (m_how != IntPtr.Zero)
			{
				// An outstanding lock is released first, while the handle is still valid.
				if (m_bmpdata != null)
				{
					((Bitmap)this).UnlockBits (m_bmpdata);
				}
				GL.Destroy (m_how);
				m_how = IntPtr.Zero;
			}
		}

		#endregion Dispose

		// save image
		public void Save (string filename, ImageFormat format)
		{
			PAL_ERROR ar;
			BOOL boolSupported;
			// Checked before the file is opened, so an unsupported format throws without creating
			// or truncating the file.
			ar = GL.IsSupportedImageFormat(format.m_imgfmt, out boolSupported);
			MISC.HandleAr(ar);
			if (!MISC.FFromBool(boolSupported))
			{
				throw new NotSupportedException();
			}
			System.IO.FileStream fileout = new System.IO.FileStream (filename, FileMode.Create);
			try
			{
				Save (fileout, format);
			}
			finally
			{
				fileout.Close();
			}
		}

		// save image
		public void Save (System.IO.Stream stream, ImageFormat format)
		{
			if (stream == null)
			{
				throw new ArgumentNullException("stream");
			}
			// The native encoder drives the stream through seek and write calls, so a stream that
			// cannot seek or write is refused up front.
			if (!stream.CanSeek || !stream.CanWrite)
			{
				throw new ArgumentException();
			}

			PAL_ERROR ar = GL.SaveImage (m_how, format.m_imgfmt, StreamWrapper.CreateStreamCallback(stream));
			MISC.HandleAr(ar);
		}

		internal IntPtr m_how;
		internal int m_cx, m_cy;
		internal System.Drawing.Imaging.BitmapData m_bmpdata = null;
	};

	// Bitmap
	public sealed class Bitmap : Image
	{
		// initialize from a memorystream
		private void _InitFromMemoryStream (MemoryStream mstream)
		{
			PAL_ERROR ar;
			// GetBuffer can be longer than the data, so Length limits how many bytes the loader
			// reads.
			byte[] rgb = mstream.GetBuffer();
			int cb = (int)mstream.Length;
			IntPtr bmp;
			ar = GL.LoadBitmapFromMemory (rgb, cb, out bmp);
			if (ar >= 0)
			{
				int cx, cy;
				ar = GL.GetBitmapInfo (bmp, out cx, out cy);
				// Fields are set only when both the load and the size query succeed.
				if (ar >= 0)
				{
					m_how = bmp;
					m_cx = cx;
					m_cy = cy;
				}
			}
			MISC.HandleAr(ar);
		}

		// initialize
		private void _Init (int cx, int cy)
		{
			PAL_ERROR ar;
			IntPtr bmp;
			ar = GL.Create (cx, cy, out bmp);
			if (ar >= 0)
			{
				m_cx = cx;
				m_cy = cy;
				m_how = bmp;
			}
			MISC.HandleAr(ar);
		}

		// initialize from existing how
		internal Bitmap (IntPtr how, int cx, int cy)
		{
			m_how = how;
			m_cx = cx;
			m_cy = cy;
		}

		// create bitmap from Image
		public Bitmap (Image image)
		{
			_Init (image.m_cx, image.m_cy);
			// A source without a handle yields a blank bitmap of the same size; otherwise the
			// source is drawn at the origin.
			if (image.m_how != IntPtr.Zero)
			{
				Graphics gp = Graphics.FromImage(this);
				try
				{
					gp.DrawImage (image, 0, 0);
				}
				finally
				{
					gp.Dispose();
				}
			}
		}

		// Bitmap Constructors
		public Bitmap (int width, int height)
		{
			_Init (width, height);
		}

		// create bitmap from width, height, PixelFormat
		public Bitmap (int width, int height, PixelFormat format)
		{
			PAL_ERROR ar;
			IntPtr how;
			ar = GL.CreatePixfmt (width, height, format, out how);
			if (ar >= 0)
			{
				m_cx = width;
				m_cy = height;
				m_how = how;
			}
			MISC.HandleAr(ar);
		}

		// create bitmap from stream
		public Bitmap (System.IO.Stream stream)
		{
			long seek = 0;
			// Seekable streams are read from the start and then put back at their earlier
			// position; others are read from where they are.
			if (stream.CanSeek)
			{
				seek = stream.Position;
				stream.Seek(0, 0 /* SeekOrigin.Begin */);
			}
			_InitFromMemoryStream (MISC.CreateMemoryStream(stream));
			if (stream.CanSeek)
			{
				stream.Seek (seek, 0 /* SeekOrigin.Begin */);
			}
		}

		// create bitmap from file
		public Bitmap (string filename)
		{
			FileStream fs = new FileStream (filename, FileMode.Open, FileAccess.Read);
			try
			{
				_InitFromMemoryStream (MISC.CreateMemoryStream(fs));
			}
			catch (Exception ex)
			{
				throw ex;
			}
			finally
			{
				fs.Close ();
			}
		}

		// GetHBitmap
		public IntPtr GetHbitmap ()
		{
			PAL_ERROR ar;
			IntPtr hbitmap;
			ar = GL.GetHbitmapFromHow (m_how, out hbitmap);
			MISC.HandleAr(ar);
			return hbitmap;
		}

		// set pixel
		public void SetPixel (int x, int y, Color color)
		{
			PAL_ERROR ar = GL.SetPixel (m_how, x, y, ref color.m_clr);
			MISC.HandleAr(ar);
		}

		// get pixel
		public Color GetPixel (int x, int y)
		{
			PAL_ERROR ar;
			int n;
			ar = GL.GetPixel (m_how, x, y, out n);
			MISC.HandleAr(ar);
			return new Color(n);
		}

		// LockBits
		public BitmapData LockBits (Rectangle rect, ImageLockMode flags, PixelFormat format)
		{
			// Only one lock may be open at a time, and it must cover the whole bitmap with one of
			// the three plain lock modes.
			if (m_bmpdata != null)
			{
				throw new Exception();
			}
			if ((flags != ImageLockMode.ReadWrite && flags != ImageLockMode.ReadOnly && flags != ImageLockMode.WriteOnly) ||
				rect != new System.Drawing.Rectangle(0, 0, m_cx, m_cy))
			{
				throw new ArgumentException();
			}
			PAL_ERROR ar;
			BitmapData bmpdata = new BitmapData(format, flags);
			ar = GL.LockBits (m_how, ref bmpdata.m_bmpdata);
			MISC.HandleAr(ar);
			// Recorded only after the native lock succeeds.
			m_bmpdata = bmpdata;
			return bmpdata;
		}

		// UnlockBits
		public void UnlockBits (BitmapData bitmapdata)
		{
			// Only the BitmapData returned by the current LockBits is accepted.
			if (bitmapdata != m_bmpdata || bitmapdata == null)
			{
				throw new ArgumentException();
			}
			// Cleared before the native call, so the bitmap counts as unlocked even if unlocking
			// fails.
			m_bmpdata = null;
			PAL_ERROR ar = GL.UnlockBits (m_how, ref bitmapdata.m_bmpdata);
			MISC.HandleAr(ar);
		}
	};
}
