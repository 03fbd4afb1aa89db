/*
 * Links Eto controls and System.Windows.Forms controls in both directions and caches each pairing.
 * ToSwf first looks for a cached counterpart under Swf_Key. Failing that, it builds a dedicated
 * wrapper for windows, check boxes and text boxes, or wraps the Eto control's native view with
 * Control.FromHandle. ToEto goes the other way: it wraps a Forms control in an Eto control backed
 * by SwfHandler and records the pair on both sides. Mouse and size changes flow from Eto to the
 * Forms side, and SwfHandler attaches the Forms control to its window's form when loaded.
 */
using Eto.Mac.Forms.Controls;
using System.Reflection;
using System.Drawing;

namespace System.Windows.Forms
{
	static class EtoExtensions
	{
		/// <summary>
		/// Properties key holding an Eto control's Forms counterpart; ToSwf reads and writes it,
		/// and ToEto sets it.
		/// </summary>
		static readonly object Swf_Key = new object();
		/// <summary>
		/// Only reads the cache and never creates a counterpart; a null control yields null.
		/// </summary>
		public static Control AsSwf(this Eto.Forms.Control control)
		{
			return control?.Properties.Get<Control> (Swf_Key);
		}
		
		public static Control ToSwf(this Eto.Forms.Control control)
		{
			return control.ToSwf(false);
		}
		
		public static Control ToSwf(this Eto.Forms.Control control, bool attach)
		{
			if (control == null)
				return null;
			
			// Returning the cached counterpart keeps one wrapper per Eto control, so the event
			// handlers in CreateSwfControl are not subscribed twice.
			var c = control.Properties.Get<Control>(Swf_Key);
			
			if (c != null)
				return c;

			if (control is Eto.Forms.Window)
				c = new EtoForm((Eto.Forms.Window)control);
			else if (control is Eto.Forms.CheckBox)
				c = new EtoCheckBox((Eto.Forms.CheckBox)control);
			else if (control is Eto.Forms.TextBox)
				c = new EtoTextBox((Eto.Forms.TextBox)control);
			else
				c = CreateSwfControl(control, attach);				
			
			control.Properties.Set(Swf_Key, c);
			return c;
		}

		class SwfHandler : NativeControlHandler
		{
			static readonly object HandleCreated_Key = new object();
			public Control SwfControl { get; set; }

			public SwfHandler(Control control)
				: base(ObjCRuntime.Runtime.GetNSObject<AppKit.NSView>(control.Handle))
			{
				SwfControl = control;
				// Size changes invalidate Eto's measurement so that GetPreferredSize is queried
				// again.
				control.SizeChanged += (sender, e) => InvalidateMeasure();
				control.ClientSizeChanged += (sender, e) => InvalidateMeasure();
			}

			bool HandleCreated
			{
				// Kept in the widget's Properties and defaults to false until OnLoad sets it.
				get { return Widget.Properties.Get<bool>(HandleCreated_Key); }
				set { Widget.Properties.Set(HandleCreated_Key, value, false); }
			}

			public override void OnLoad(EventArgs e)
			{
				base.OnLoad(e);
				// Layout runs while the static DisableLayoutSubtree counter is raised; the
				// decrement afterwards restores its previous value.
				System.Windows.Forms.Control.DisableLayoutSubtree++;
				SwfControl.PerformLayout();
				System.Windows.Forms.Control.DisableLayoutSubtree--;
				if (SwfControl.Parent == null)
				{
					var window = Widget.ParentWindow;
					if (window != null)
					{
						SwfControl.Parent = window.ToSwf();
						// The flag limits FireHandleCreated to once per widget, even if OnLoad
						// runs again.
						if (!HandleCreated)
						{
							HandleCreated = true;
							SwfControl.FireHandleCreated(EventArgs.Empty);
						}
					}
				}
			}

			static readonly object SwfForm_Key = new object();

			public override Eto.Drawing.SizeF GetPreferredSize(Eto.Drawing.SizeF availableSize)
			{
				var size = SwfControl.PreferredSize;
				var padding = SwfControl.Padding;
				// Padding is added on top of the preferred size: a 100x20 preferred size with
				// Padding 4 on every side gives 108x28.
				return new Eto.Drawing.SizeF(size.Width + padding.Horizontal, size.Height + padding.Vertical);
			}
		}

		static Control CreateSwfControl(Eto.Forms.Control control, bool attach)
		{
			var ctl = Control.FromHandle(((Foundation.NSObject)Eto.Forms.XamMac2Helpers.ToNative(control, attach)).Handle);
			// If the Forms parent changes before the Eto control has loaded, the control is
			// attached natively.
			ctl.ParentChanged += (sender, e) => { if (!control.Loaded) control.AttachNative(); };
			control.MouseMove += (sender, e) => raise("OnMouseMove", e.ToSwf());
			control.MouseDown += (sender, e) => raise("OnMouseDown", e.ToSwf());
			control.MouseUp += (sender, e) => raise("OnMouseUp", e.ToSwf());
			control.MouseDoubleClick += (sender, e) => raise("OnMouseDoubleClick", e.ToSwf());

			// The flag stops re-entry if assigning ctl.Size causes control.SizeChanged to fire
			// again.
			var changing = false;
			Eto.Drawing.Size size = control.Size;
			control.SizeChanged += (sender, e) => {
				if (changing)
					return;
				changing = true;
				size = control.Size;
				ctl.Size = new System.Drawing.Size(size.Width, size.Height);
				changing = false;
			};
			control.LoadComplete += (sender, e) =>
			{
				if (ctl.Parent == null && control.ParentWindow != null)
					ctl.Parent = control.ParentWindow.ToSwf();
			};
			ctl.Size = new System.Drawing.Size(size.Width, size.Height);
			ctl.etocontrol = control;
			return ctl;

			void raise(string name, object args)
			{
				// The protected On* method is looked up by name on each event; if none is found,
				// meth is null and the event is dropped.
				var meth = ctl.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic);
				meth?.Invoke(ctl, new[] { args });
			}
		}

		public static Form ToSwf(this Eto.Forms.Window window)
		{
			return (Form)ToSwf((Eto.Forms.Control)window);
		}

		/// <summary>
		/// Maps Primary to Left, Alternate to Right and Middle to Middle, so Primary plus Middle
		/// becomes Left|Middle. The click count is fixed at 1, and the coordinates and wheel delta
		/// are truncated to int.
		/// </summary>
		public static MouseEventArgs ToSwf(this Eto.Forms.MouseEventArgs e)
		{
			var btn = MouseButtons.None;
			if (e.Buttons.HasFlag(Eto.Forms.MouseButtons.Primary))
				btn |= MouseButtons.Left;
			if (e.Buttons.HasFlag(Eto.Forms.MouseButtons.Alternate))
				btn |= MouseButtons.Right;
			if (e.Buttons.HasFlag(Eto.Forms.MouseButtons.Middle))
				btn |= MouseButtons.Middle;
			return new MouseEventArgs(btn, 1, (int)e.Location.X, (int)e.Location.Y, (int)e.Delta.Height);
		}

		public static Eto.Forms.Control ToEto(this Control control)
		{
			var ctl = control.etocontrol;
			if (ctl != null)
				return ctl;
			ctl = new Eto.Forms.Control(new SwfHandler(control));
			// The pair is recorded both ways, so ToSwf on the new Eto control returns the original
			// control.
			ctl.Properties.Set(Swf_Key, control);
			control.etocontrol = ctl;
			return ctl;
		}
	}
}
