/*
 * Shows a one-page tip through host calls when a player entity enters and hides it when a player
 * exits. The page text is built in the host's tip buffer from locale text and a key name, and the
 * per-instance flags in localInstanceData are reset by init.
 */
using System.Runtime.InteropServices;
using System.Text;

/// <summary>
/// Content script
/// </summary>
class Tip_WallrunJump_Exploration
{
	[DllImport("__Internal")]
	static extern System.IntPtr sIsPlayer(System.IntPtr player);
	[DllImport("__Internal")]
	static extern bool sInteruptable(System.IntPtr player);

	[DllImport("__Internal")]
	static extern void sClearTips();
	[DllImport("__Internal")]
	static extern void sAddTipPage(string imgPath, string text, float time);
	[DllImport("__Internal")]
	static extern void sDisplayTip(bool freeze);
	[DllImport("__Internal")]
	static extern void sHideTip();
	[DllImport("__Internal")]
	static extern void sGetKeyNameFromInputType(StringBuilder buffer, uint inputType);

	[DllImport("__Internal")]
	static extern void sClearTipBuffer();
	[DllImport("__Internal")]
	static extern void sTipBufferAddKeyNameFromInputType(uint inputType);
	[DllImport("__Internal")]
	static extern void sTipBufferAddLocaleText(uint index);
	[DllImport("__Internal")]
	static extern void sAddTipPageFromBuffer(float time);

	public struct localInstanceData
	{
		public float 	startTime;
		public bool 	isOpen;
		/// <summary>
		/// opened stays true after the first player entry, while isOpen goes back to false on every
		/// exit.
		/// </summary>
		public bool 	opened;
	}
	
	static int getDataSize()
	{
	    return Marshal.SizeOf (typeof(localInstanceData));
	}

	static void init(ref localInstanceData data)
	{
		data.startTime = -1.0f;
		data.isOpen = false;
		data.opened = false;
	}
	
	static void showTips(bool pause) {
		sClearTips();
		// Clearing first keeps only the three appends below, joined in order: locale text, key
		// name, locale text.
		sClearTipBuffer();
		sTipBufferAddLocaleText(32);
		sTipBufferAddKeyNameFromInputType(16);
		sTipBufferAddLocaleText(33);
		
        sAddTipPageFromBuffer(2.5f);

		// Passing false displays the tip without freezing.
		sDisplayTip(false);
	}

	static void onEnter(ref localInstanceData data, System.IntPtr entity)
	{
		if (sIsPlayer(entity).ToInt64() != 0)
		{
			showTips(!data.opened);
			data.isOpen = true;
			data.opened = true;
		}
	}

	static void onStay(ref localInstanceData data, System.IntPtr entity)
	{
	}

	static void onExit(ref localInstanceData data, System.IntPtr entity)
	{
		if (sIsPlayer(entity).ToInt64() != 0)
		{
			sHideTip();
		}
		// This runs for any exiting entity, but the tip is hidden only when a player exits.
		data.isOpen = false;
	}
}
