/*
 * Shows a three-page tip when a player entity enters and hides it when a player leaves.
 * Per-instance state lives in localInstanceData, whose size getDataSize reports, and which init
 * and the enter, stay and exit handlers receive by reference. Only the first entry asks the
 * display to freeze.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

class Tip_DJump
{
	[DllImport("__Internal")] static extern IntPtr sIsPlayer(IntPtr player);

	[DllImport("__Internal")] static extern Boolean sInteruptable(IntPtr player);

	[DllImport("__Internal")] static extern void sClearTips();
	[DllImport("__Internal")] static extern void sAddTipPage(string imgPath, string text, float time);
	[DllImport("__Internal")] static extern void sDisplayTip(Boolean freeze);
	[DllImport("__Internal")] static extern void sHideTip();
	[DllImport("__Internal")] static extern void sGetKeyNameFromInputType(StringBuilder buffer, uint inputType);
	[DllImport("__Internal")] static extern void sGetLocaleText(StringBuilder buffer, uint index);
	[DllImport("__Internal")] static extern void sClearTipBuffer();
	[DllImport("__Internal")] static extern void sTipBufferAddKeyNameFromInputType(uint inputType);
	[DllImport("__Internal")] static extern void sTipBufferAddLocaleText(uint index);
	[DllImport("__Internal")] static extern void sAddTipPageFromBuffer(float time);

	public struct localInstanceData {
		public float startTime;
		public bool isOpen;
		public bool opened;
	}

	static Int32 getDataSize() {
		return Marshal.SizeOf(typeof(localInstanceData));
	}

	static void init(ref localInstanceData data) {
		data.startTime = -1f;
		data.isOpen = false;
		data.opened = false;
	}

	/// <summary>
	/// Each page is built by clearing the tip buffer, adding one locale text and committing it with
	/// a 2-second time.
	/// </summary>
	static void showTips(Boolean pause) {
		sClearTips();

		sClearTipBuffer();
		sTipBufferAddLocaleText(4);
		sAddTipPageFromBuffer(2f);

		sClearTipBuffer();
		sTipBufferAddLocaleText(5);
		sAddTipPageFromBuffer(2f);

		sClearTipBuffer();
		sTipBufferAddLocaleText(6);
		sAddTipPageFromBuffer(2f);

		sDisplayTip(pause);
	}

	static void onEnter(ref localInstanceData data, IntPtr entity) {
		// A non-zero pointer from sIsPlayer marks the entity as a player; other entities change
		// nothing here.
		if (sIsPlayer(entity).ToInt64() != 0) {
			// opened is still false only on the first entry, so later entries pass false and show
			// the tips without freezing.
			showTips(!data.opened);
			data.isOpen = true;
			data.opened = true;
		}
	}

	static void onStay(ref localInstanceData data, IntPtr entity) {
	}

	static void onExit(ref localInstanceData data, IntPtr entity) {
		if (sIsPlayer(entity).ToInt64() != 0) {
			sHideTip();
		}

		// isOpen is reset on any exit, player or not, while opened stays true once set.
		data.isOpen = false;
	}
}
