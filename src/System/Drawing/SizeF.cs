namespace System.Drawing
{
    using System;

    /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF"]/*' />
    /// <devdoc>
    ///    <para>Stores an ordered pair of floating-point numbers, which
    ///       specify a height and width.</para>
    /// </devdoc>
    public struct SizeF {

        /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF.Empty"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Represents a <see cref='T:System.Drawing.SizeF'/> whose width
        ///       and height are zero.
        ///       </para>
        ///    
        /// </devdoc>
        public static readonly SizeF Empty = new SizeF();

        /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF.SizeF"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Initializes a new instance of the <see cref='T:System.Drawing.SizeF'/> class
        ///       from the specified width and height.
        ///    </para>
        /// </devdoc>
        public SizeF(float width, float height) {
            m_cx = width;
            m_cy = height;
        }

        /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF.ToSize"]/*' />
        /// <devdoc>    
        ///    <para>Converts this <see cref='T:System.Drawing.SizeF'/> to a
        ///       <see cref='T:System.Drawing.Size'/> by truncating its components.</para>
        /// </devdoc>
        public Size ToSize() {
            // Each component is truncated toward zero, so (2.9, -1.7) becomes (2, -1).
            return new Size((int)m_cx, (int)m_cy);
        }

	    [CLSCompliant(false)]
        internal float  m_cx;
	    [CLSCompliant(false)]
        internal float  m_cy;

        /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF.Width"]/*' />
        /// <devdoc>
        ///    <para>
        ///       The horizontal component of this <see cref='T:System.Drawing.SizeF'/> .
        ///    </para>
        /// </devdoc>
        public float Width {
            get {
                return m_cx;
            }
            set {
                m_cx = value;
            }
        }

        /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF.Height"]/*' />
        /// <devdoc>
        ///    <para>
        ///       The vertical component of this <see cref='T:System.Drawing.SizeF'/> .
        ///    </para>
        /// </devdoc>
        public float Height {
            get {
                return m_cy;
            }

            set {
                m_cy = value;
            }
        }

        /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF.IsEmpty"]/*' />
        /// <devdoc>
        ///    <para>
        /// Indicates if both <see cref='System.Drawing.SizeF.Width'/>
        ///       and <see cref='System.Drawing.SizeF.Height'/>
        ///       are zero.
        ///    </para>
        /// </devdoc>
        public bool IsEmpty {
            get {
                // This is an exact float comparison: -0f counts as zero, but 0.0001f makes the
                // size non-empty.
                return m_cx == 0 && m_cy == 0;
            }
        }

        /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF.Equals"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Tests whether the specified object is a <see cref='T:System.Drawing.SizeF'/>
        ///       and is equivalent to this <see cref='T:System.Drawing.SizeF'/>.
        ///    </para>
        /// </devdoc>
        public override bool Equals(object obj) {
            SizeF comp;
            //
            // trivial case
            //
            bool ret = false;

            //
            // perform actual test for equality
            //
            if (obj is SizeF) {
                comp = (SizeF)obj;
                // Float == is used, so a size with a NaN component is never equal to anything,
                // itself included. Sizes of 0 and -0 compare equal.
                ret = (this == comp);
            }
            return ret;
        }

        /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF.GetHashCode"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Calculates and retrieves a hash code based on the <see cref='P:System.Drawing.SizeF.Width'/> and <see cref='P:System.Drawing.SizeF.Height'/>
        ///       values of the <see cref='T:System.Drawing.SizeF'/>.
        ///    </para>
        /// </devdoc>
        public override int GetHashCode() {
            // The hash comes from ValueType's default implementation, not from Width and Height
            // directly.
            return base.GetHashCode();
        }

        /*
         * Operators
         */
        /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF.op_Equality"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Tests whether two <see cref='T:System.Drawing.SizeF'/> objects are
        ///       identical.
        ///    </para>
        /// </devdoc>
        public static bool operator == (SizeF sizef1, SizeF sizef2) {
            // Exact comparison with no tolerance, so results of float arithmetic that differ in
            // the last bit are not equal.
            return sizef1.m_cx == sizef2.m_cx && sizef1.m_cy == sizef2.m_cy;
        }

        /// <include file='doc\SizeF.uex' path='docs/doc[@for="SizeF.op_Inequality"]/*' />
        /// <devdoc>
        ///    <para>
        ///       Tests whether two <see cref='T:System.Drawing.SizeF'/> objects are different.
        ///    </para>
        /// </devdoc>
        public static bool operator != (SizeF sizef1, SizeF sizef2) {
            return !(sizef1 == sizef2);
        }
    }
}
