/*
 * Holds at most one transparent color key: a color plus a flag that says whether a key is set.
 */
namespace System.Drawing.Imaging
{
    using System;
    using System.Drawing;

    /// <include file='doc\ImageAttributes.uex' path='docs/doc[@for="ImageAttributes"]/*' />
    public sealed class ImageAttributes
    {
        /// <include file='doc\ImageAttributes.uex' path='docs/doc[@for="ImageAttributes.ImageAttributes"]/*' />
        public ImageAttributes()
        {
        }

        /// <summary>
        /// m_colorKey is meaningful only while m_fKey is true.
        /// </summary>
        internal Color	m_colorKey;
        internal bool	m_fKey;


        /// <include file='doc\ImageAttributes.uex' path='docs/doc[@for="ImageAttributes.SetColorKey"]/*' />
        public void SetColorKey(Color colorLow, Color colorHigh) {
			// Only a single-color key is supported. A range whose low and high colors differ
			// throws ArgumentException.
			if (colorLow != colorHigh) {
				throw new ArgumentException();
			}
			this.m_colorKey = colorLow;
			this.m_fKey = true;
        }

		/// <include file='doc\ImageAttributes.uex' path='docs/doc[@for="ImageAttributes.ClearColorKey"]/*' />
		public void ClearColorKey() {
			// Only the flag is cleared, and m_colorKey keeps the last color.
			this.m_fKey = false;
		}
    }
}
