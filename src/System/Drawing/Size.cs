namespace System.Drawing
{
    using System;

    /// <include file='doc\Size.uex' path='docs/doc[@for="Size"]/*' />
    /// <devdoc>
    ///    <para>Stores an ordered pair of integers, which specify a
    ///       height and width.</para>
    /// </devdoc>
    public struct Size {
	    /// <include file='doc\Size.uex' path='docs/doc[@for="Size.Empty"]/*' />
	    /// <devdoc>
	    ///    <para>
	    ///       Represents a <see cref='T:System.Drawing.Size'/> whose width and height are zero.
	    ///    </para>
	    /// </devdoc>
	    public static readonly Size Empty = new Size();
	
	    /// <include file='doc\Size.uex' path='docs/doc[@for="Size.Size"]/*' />
	    /// <devdoc>
	    ///    <para>
	    ///       Initializes a new instance of the <see cref='T:System.Drawing.Size'/>
	    ///       class from the specified width and height.
	    ///    </para>
	    /// </devdoc>
	    public Size(int width, int height) {
	        m_cx = width;
	        m_cy = height;
	    }

	    [CLSCompliant(false)]
	    internal int m_cx;
	    [CLSCompliant(false)]
	    internal int m_cy;

	    /// <include file='doc\Size.uex' path='docs/doc[@for="Size.Width"]/*' />
	    /// <devdoc>
	    ///    <para>
	    ///       Gets or
	    ///       sets the horizontal component of this <see cref='T:System.Drawing.Size'/> .
	    ///    </para>
	    /// </devdoc>
	    public int Width {
	        get {
	            return m_cx;
	        }
	        set {
	            m_cx = value;
	        }
	    }
	
	
	    /// <include file='doc\Size.uex' path='docs/doc[@for="Size.Height"]/*' />
	    /// <devdoc>
	    ///    <para>
	    ///       Gets or sets the vertical component of this <see cref='T:System.Drawing.Size'/> .
	    ///    </para>
	    /// </devdoc>
	    public int Height {
	        get {
	            return m_cy;
	        }

	        set {
	            m_cy = value;
	        }
	    }
	
	    /// <include file='doc\Size.uex' path='docs/doc[@for="Size.IsEmpty"]/*' />
	    /// <devdoc>
	    /// <para>
	    ///       Returns true if
	    ///       <see cref='System.Drawing.Size.Width'/> and
	    ///    <see cref='System.Drawing.Size.Height'/> are 0.
	    ///    
	    ///    </para>
	    /// </devdoc>
	    public bool IsEmpty {
	        get {
	            // Both components must be zero: (0, 5) is not empty.
	            return m_cx == 0 && m_cy == 0;
	        }
	    }

	    /// <include file='doc\Size.uex' path='docs/doc[@for="Size.Equals"]/*' />
	    public override bool Equals(object obj) {
	        if (obj is Size) {
	            Size comp = (Size)obj;

	            // Note value types can't have derived classes, so we don't need to
	            // check the actual type of comp.
	            return (this.m_cx == comp.m_cx) && (this.m_cy == comp.m_cy);
	        }
	        return false;
	    }

	    /// <include file='doc\Size.uex' path='docs/doc[@for="Size.GetHashCode"]/*' />
	    public override int GetHashCode() {
	        unchecked {
	            // The XOR hash is symmetric, so (3, 5) and (5, 3) both hash to 6, and any (n, n)
	            // hashes to 0.
	            return m_cx ^ m_cy;
	        }
	    }

	    /// <include file='doc\Size.uex' path='docs/doc[@for="Size.op_Equality"]/*' />
	    public static bool operator == (Size left, Size right) {
	        // Compares the same two fields as Equals, so == and Equals always agree.
	        return left.m_cx == right.m_cx && left.m_cy == right.m_cy;
	    }

	    /// <include file='doc\Size.uex' path='docs/doc[@for="Size.op_Inequality"]/*' />
	    public static bool operator != (Size left, Size right) {
	        return !(left == right);
	    }
	}
}
