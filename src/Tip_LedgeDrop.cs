/*
 * Shows a one-page control tip when a player enters and hides it when a player leaves, through
 * native tip functions resolved from "__Internal". The caller owns a localInstanceData, sizes it
 * with getDataSize, sets it up with init, then passes it by ref to onEnter, onStay and onExit.
 */
using System.Runtime.InteropServices;

internal class Tip_LedgeDrop
{
	[DllImport("__Internal", EntryPoint = "sIsPlayer")]
	static extern System.IntPtr sIsPlayer(System.IntPtr player);

	[DllImport("__Internal", EntryPoint = "sInteruptable")]
	static extern bool sInteruptable(System.IntPtr player);


	[DllImport("__Internal", EntryPoint = "sClearTips")]
	static extern void sClearTips();


	[DllImport("__Internal", EntryPoint = "sAddTipPage")]
	static extern void sAddTipPage(string imgPath, string text, float time);


	[DllImport("__Internal", EntryPoint = "sDisplayTip")]
	static extern void sDisplayTip(bool freeze);


	[DllImport("__Internal", EntryPoint = "sHideTip")]
	static extern void sHideTip();


	[DllImport("__Internal", EntryPoint = "sGetKeyNameFromInputType")]
	static extern void sGetKeyNameFromInputType(System.Text.StringBuilder buffer, uint inputType);


	[DllImport("__Internal", EntryPoint = "sClearTipBuffer")]
	static extern void sClearTipBuffer();


	[DllImport("__Internal", EntryPoint = "sTipBufferAddKeyNameFromInputType")]
	static extern void sTipBufferAddKeyNameFromInputType(uint inputType);


	[DllImport("__Internal", EntryPoint = "sTipBufferAddLocaleText")]
	static extern void sTipBufferAddLocaleText(uint index);


	[DllImport("__Internal", EntryPoint = "sAddTipPageFromBuffer")]
	static extern void sAddTipPageFromBuffer(float time);



	public struct localInstanceData
	{
		public float startTime;
		public bool isOpen;
		public bool opened;
	}


	/// <summary>
	/// The size comes from Marshal.SizeOf, so it is the unmanaged layout of the struct, which can
	/// differ from its managed size.
	/// </summary>
	static int getDataSize()
	{
		return Marshal.SizeOf(typeof(localInstanceData));
	}


	static void init(ref localInstanceData data) {
		// Defaults: start time -1, tip neither open now nor ever opened.
		data.startTime = -1.0f;
		data.isOpen = false;
		data.opened = false;
	}


	static void showTips(bool pause) {
		// The tip list and buffer are cleared first. One page is then built from locale text 19,
		// the key name for input type 32 and locale text 20, shown with time 1.0 and displayed
		// without freezing.
		sClearTips();
		
		sClearTipBuffer();
		sTipBufferAddLocaleText(19);
		sTipBufferAddKeyNameFromInputType(32);
		sTipBufferAddLocaleText(20);
		sAddTipPageFromBuffer(1.0f);
		sDisplayTip(false);
	}


	static void onEnter( ref localInstanceData data, System.IntPtr entity) {
		System.IntPtr player = sIsPlayer(entity);
		// A nonzero pointer from sIsPlayer marks the entity as a player. opened stays true after
		// exit, while isOpen is true only while inside.
		if( player.ToInt64() != 0){
			showTips(!data.opened);
			data.isOpen = true;
			data.opened = true;
		}
	}


	static void onStay( ref localInstanceData data, System.IntPtr entity ) {
	}


	static void onExit(ref localInstanceData data, System.IntPtr entity) {
		System.IntPtr player = sIsPlayer(entity);
		if( player.ToInt64() != 0){
			sHideTip();
		}
		// isOpen is cleared for any exiting entity, but the tip is hidden only when a player
		// leaves.
		data.isOpen = false;
	}
}
