namespace System.Drawing {
    using Microsoft.Win32;
    using System.Runtime.CompilerServices;
    

    /// <include file='doc\SystemColors.uex' path='docs/doc[@for="SystemColors"]/*' />
    /// <devdoc>
    ///    <para>
    ///       Specifies constants that define colors of window display elements.
    ///    </para>
    /// </devdoc>
    public sealed class SystemColors {
        
        /// <summary>
        /// Only static members are exposed, so the class cannot be instantiated.
        /// </summary>
        private SystemColors() {
        }
        
        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.ActiveBorder"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the border color of the active window.
        /// </devdoc>
        public static Color ActiveBorder {
            get {
                // Each property passes a fixed system colour index to Color.FromSysIcv. The inline
                // comment names the element read, and the indices do not follow the order of the
                // properties.
                return Color.FromSysIcv(10/*SystemColors.IDX_ACTIVEBORDER*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.ActiveCaption"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the title bar 
        ///   color of the active window.
        /// </devdoc>
        public static Color ActiveCaption {
            get {
                return Color.FromSysIcv(2/*SystemColors.IDX_ACTIVECAPTION*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.ActiveCaptionText"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the color of the text 
        ///   in the title bar of the active window.
        /// </devdoc>
        public static Color ActiveCaptionText {
            get {
                // ActiveCaptionText reads the general caption-text entry, while
                // InactiveCaptionText below has its own index.
                return Color.FromSysIcv(9/*SystemColors.IDX_CAPTIONTEXT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.AppWorkspace"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the background color of an application's workspace. 
        /// </devdoc>
        public static Color AppWorkspace {
            get {
                return Color.FromSysIcv(12/*SystemColors.IDX_APPWORKSPACE*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.Control"]/*' />
        /// <devdoc>
        /// <para>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the face color of a 3-D element.</para>
        /// </devdoc>
        public static Color Control {
            get {
                // Control and the related 3-D properties below read the 3-D face, shadow, dark
                // shadow, highlight and light entries. Changing a property's number changes which
                // system element it follows.
                return Color.FromSysIcv(15/*SystemColors.IDX_3DFACE*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.ControlDark"]/*' />
        /// <devdoc>
        /// <para>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the shadow color of a 3-D element.</para>
        /// </devdoc>
        public static Color ControlDark {
            get {
                return Color.FromSysIcv(16/*SystemColors.IDX_3DSHADOW*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.ControlDarkDark"]/*' />
        /// <devdoc>
        /// <para>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the dark shadow color of a
        ///   3-D element. The dark shadow color is the color of the outer edge of a 3-D element.</para>
        /// </devdoc>
        public static Color ControlDarkDark {
            get {
                return Color.FromSysIcv(21/*SystemColors.IDX_3DDKSHADOW*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.ControlLight"]/*' />
        /// <devdoc>
        /// <para>
        ///   Gets a <see cref='System.Drawing.Color'/> 
        ///   that represents the highlight color of a 3-D element.</para>
        /// </devdoc>
        public static Color ControlLight {
            get {
                // ControlLight reads the 3DHILIGHT entry while ControlLightLight reads 3DLIGHT, as
                // their index comments state.
                return Color.FromSysIcv(22/*SystemColors.IDX_3DHILIGHT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.ControlLightLight"]/*' />
        /// <devdoc>
        /// <para>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the light color of a 3-D element.
        /// </para>
        /// </devdoc>
        public static Color ControlLightLight {
            get {
                return Color.FromSysIcv(20/*SystemColors.IDX_3DLIGHT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.ControlText"]/*' />
        /// <devdoc>
        /// <para>
        ///   Gets a <see cref='System.Drawing.Color'/>that represents the color of text in a 3-D element.</para>
        /// </devdoc>
        public static Color ControlText {
            get {
                // ControlText reads the button-text entry, not a separate control-text index.
                return Color.FromSysIcv(18/*SystemColors.IDX_BTNTEXT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.Desktop"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the background color of the desktop.
        /// </devdoc>
        public static Color Desktop {
            get {
                return Color.FromSysIcv(1/*SystemColors.IDX_DESKTOP*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.GrayText"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> 
        ///   that represents the color of dimmed text. Items in a list that are disabled are displayed in dimmed text.
        /// </devdoc>
        public static Color GrayText {
            get {
                return Color.FromSysIcv(17/*SystemColors.IDX_GRAYTEXT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.Highlight"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the background color 
        ///   of selected items. Controls such as a list view or a tree view display selected items in this color.
        /// </devdoc>
        public static Color Highlight {
            get {
                return Color.FromSysIcv(13/*SystemColors.IDX_HIGHLIGHT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.HighlightText"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> 
        ///   that represents the color of text in selected items.
        /// </devdoc>
        public static Color HighlightText {
            get {
                return Color.FromSysIcv(14/*SystemColors.IDX_HIGHLIGHTTEXT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.HotTrack"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> 
        ///   that represents the color used to designate hot-tracked items.  
        ///   Hot-tracked items appear as hyperlinks.
        /// </devdoc>
        public static Color HotTrack {
            get {
                return Color.FromSysIcv(26/*SystemColors.IDX_HOTLIGHT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.InactiveBorder"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> 
        ///   that represents the border color of an inactive window.
        /// </devdoc>
        public static Color InactiveBorder {
            get {
                return Color.FromSysIcv(11/*SystemColors.IDX_INACTIVEBORDER*/);
            }
        }
        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.InactiveCaption"]/*' />
        /// <devdoc>
        /// <para>
        ///   Gets a <see cref='System.Drawing.Color'/> 
        ///   that represents the background color of an inactive window's title bar.
        /// </para>
        /// </devdoc>
        public static Color InactiveCaption {
            get {
                return Color.FromSysIcv(3/*SystemColors.IDX_INACTIVECAPTION*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.InactiveCaptionText"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the color 
        ///   of the text (in an inactive window's title bar).
        /// </devdoc>
        public static Color InactiveCaptionText {
            get {
                return Color.FromSysIcv(19/*SystemColors.IDX_INACTIVECAPTIONTEXT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.Info"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the background color for 
        ///   ToolTips.
        /// </devdoc>
        public static Color Info {
            get {
                return Color.FromSysIcv(24/*SystemColors.IDX_INFOBK*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.InfoText"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the text color for ToolTips.
        /// </devdoc>
        public static Color InfoText {
            get {
                return Color.FromSysIcv(23/*SystemColors.IDX_INFOTEXT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.Menu"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the background color for
        ///   menu items.
        /// </devdoc>
        public static Color Menu {
            get {
                return Color.FromSysIcv(4/*SystemColors.IDX_MENU*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.MenuText"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the color of the text of menu items.
        /// </devdoc>
        public static Color MenuText {
            get {
                return Color.FromSysIcv(7/*SystemColors.IDX_MENUTEXT*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.ScrollBar"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the background color of the scroll bar's gray area.
        /// </devdoc>
        public static Color ScrollBar {
            get {
                return Color.FromSysIcv(0/*SystemColors.IDX_SCROLLBAR*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.Window"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the background color in the client area of a window.
        /// </devdoc>
        public static Color Window {
            get {
                return Color.FromSysIcv(5/*SystemColors.IDX_WINDOW*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.WindowFrame"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the border color of a window frame.
        /// </devdoc>
        public static Color WindowFrame {
            get {
                return Color.FromSysIcv(6/*SystemColors.IDX_WINDOWFRAME*/);
            }
        }

        /// <include file='doc\Color.uex' path='docs/doc[@for="SystemColors.WindowText"]/*' />
        /// <devdoc>
        ///   Gets a <see cref='System.Drawing.Color'/> that represents the color of the text in the window.
        /// </devdoc>
        public static Color WindowText {
            get {
                return Color.FromSysIcv(8/*SystemColors.IDX_WINDOWTEXT*/);
            }
        }
   }
}
