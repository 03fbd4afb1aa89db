namespace System.Drawing {
    using System;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	
    /// <include file='doc\Pen.uex' path='docs/doc[@for="Pen"]/*' />
    /// <devdoc>
    ///    <para> Defines an object used to draw lines and curves.</para>
    /// </devdoc>
	public sealed class Pen : MarshalByRefObject, IDisposable, ICloneable {
		
	    //
	    // private fields
	    //
		// The underlying color of this pen.
	    internal Color	m_color;
	    /// <summary>
	    /// The width is stored without validation, so zero or negative widths are accepted.
	    /// </summary>
	    internal float	m_width;
		internal DashStyle m_dashstyle;

	    /// <include file='doc\Pen.uex' path='docs/doc[@for="Pen.Pen"]/*' />
		public Pen(Color color) : this(color, 1.0f) {
		}
	
	    /// <include file='doc\Pen.uex' path='docs/doc[@for="Pen.Pen1"]/*' />
		public Pen(Color color, float width) {
			this.m_color = color;
		    this.m_width = width;
		    // New pens are always solid, whatever the width.
		    this.m_dashstyle = DashStyle.Solid;
		}

	    /// <include file='doc\Pen.uex' path='docs/doc[@for="Pen.Clone"]/*' />
	    /// <devdoc>
	    ///    <para> Creates an exact copy of this <see cref='T:System.Drawing.Pen'/>.</para>
	    /// </devdoc>
		public object Clone() {
			// Clone copies every field by value. A field added to Pen must also be copied here.
			Pen penCopy = new Pen(m_color, m_width);
			
			penCopy.DashStyle = m_dashstyle;

			return penCopy;
		}

		// read/write attributes...
	    /// <include file='doc\Pen.uex' path='docs/doc[@for="Pen.Color"]/*' />
	    /// <devdoc>
	    ///    <para>
	    ///       Gets or sets the <see cref='T:System.Drawing.Color'/> of the
	    ///    <see cref='T:System.Drawing.Pen'/>.
	    ///       </para>
	    /// </devdoc>
		public Color Color {
	        get {
				return this.m_color;
			}
	
	        set {
				this.m_color = value;
			}
		}

		/// <include file='doc\Pen.uex' path='docs/doc[@for="Pen.Width"]/*' />
		/// <devdoc>
		///    <para>
		///       Gets or sets the width of the <see cref='T:System.Drawing.Pen'/>, in pixels.
		///    </para>
		/// </devdoc>
		[CLSCompliant(false)]
		public float Width {
	        get {
				return m_width;
			}
	
	        set {
				this.m_width = value;
			}
		}

	    /// <include file='doc\Pen.uex' path='docs/doc[@for="Pen.DashStyle"]/*' />
	    /// <devdoc>
	    ///    <para>
	    ///       Gets or sets the style used for dashed lines drawn with
	    ///    <see cref='T:System.Drawing.Pen'/>.
	    ///       </para>
	    /// </devdoc>
		public DashStyle DashStyle {
			get {
				return this.m_dashstyle;
			}

			set {
				this.m_dashstyle = value;
			}
		}

	    /// <include file='doc\Pen.uex' path='docs/doc[@for="Pen.Dispose"]/*' />
		public void Dispose() {

	        // nothing to do

	    }
	}
}
