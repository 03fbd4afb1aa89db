/*
 * Brushes carry a BRT type, a color and, for texture brushes, a private Bitmap copy whose native
 * handle Dispose releases.
 */
#region Using directives

using System;

using System.Drawing;       // for Color, etc.

using Microsoft.AGL.Common;
using Microsoft.AGL.Drawing;   // for BRT

#endregion

namespace System.Drawing
{
	// Brush
	public abstract class Brush : MarshalByRefObject, IDisposable
	{
		internal Brush (BRT brt)
		{
			m_brt = brt;
			m_img = null;
		}

		public void Dispose ()
		{
			// Only brushes holding an image have anything to release; a second call finds m_img
			// null and does nothing.
			if (m_img != null)
			{
				GC.SuppressFinalize (this);
				m_img.Dispose ();
				m_img = null;
			}
		}

		internal BRT m_brt;
		internal Color m_color;
		internal Image m_img;
	};

	// Solid Brush
	public sealed class SolidBrush : Brush
	{
		// constructor
		public SolidBrush (Color color) : base (BRT.BRT_SOLID)
		{
			m_color = color;
		}

		public Color Color
		{
			get { return m_color; }
			set { m_color = value; }
		}
	};

	// Texture brush
	public sealed class TextureBrush : Brush
	{
		// constructor
		public TextureBrush (Image bitmap) : base (BRT.BRT_PATTERN)
		{
			if (bitmap == null)
			{
				throw new ArgumentNullException();
			}
			// Copies the image, so the caller may dispose its own without affecting the brush.
			m_img = new Bitmap(bitmap);
		}

		public Image Image
		{
			// Each read returns a new copy that the caller must dispose.
			get { return new Bitmap(m_img); }
		}

		~TextureBrush ()
		{
			Dispose ();
		}
	};
}
