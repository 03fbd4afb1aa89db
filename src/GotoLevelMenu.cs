using System;
using System.Runtime.InteropServices;

class GotoLevelMenu {
	
	/// <summary>
	/// Per-instance state: triggered keeps the return to the level menu from firing more than once,
	/// and usePressedKey holds the hashed game-key name that onStay checks.
	/// </summary>
	public struct localInstanceData {
		public bool triggered;
		public uint usePressedKey;
	}
	
	[DllImport("__Internal", EntryPoint="sIsPlayer")]
	static extern IntPtr sIsPlayer(IntPtr player);
	
	[DllImport("__Internal", EntryPoint="sReturnToLevelMenu")]
	static extern void sReturnToLevelMenu();
	
	[DllImport("__Internal", EntryPoint="sKeyPressed")]
	static extern bool sKeyPressed(byte key);
	
	[DllImport("__Internal", EntryPoint="sClearTips")]
	static extern void sClearTips();
	
	[DllImport("__Internal", EntryPoint="sAddTipPage")]
	static extern void sAddTipPage(string imgPath, string text, float time);
	
	[DllImport("__Internal", EntryPoint="sDisplayTip")]
	static extern void sDisplayTip(bool freeze);
	
	[DllImport("__Internal", EntryPoint="sHideTip")]
	static extern void sHideTip();
	
	[DllImport("__Internal", EntryPoint="sClearTipBuffer")]
	static extern void sClearTipBuffer();
	
	[DllImport("__Internal", EntryPoint="sTipBufferAddKeyNameFromInputType")]
	static extern void sTipBufferAddKeyNameFromInputType(uint inputType);
	
	[DllImport("__Internal", EntryPoint="sTipBufferAddLocaleText")]
	static extern void sTipBufferAddLocaleText(uint index);
	
	[DllImport("__Internal", EntryPoint="sAddTipPageFromBuffer")]
	static extern void sAddTipPageFromBuffer(float time);
	
	[DllImport("__Internal", EntryPoint="sInputReleased")]
	static extern bool sInputReleased(uint inputType);
	
	[DllImport("__Internal", EntryPoint="sHashString")]
	static extern uint sHashString(string str);

	[DllImport("__Internal", EntryPoint="sGameKeyExists")]
	static extern bool sGameKeyExists(uint textKey);
	
	static int getDataSize()
	{
		return Marshal.SizeOf(typeof(localInstanceData));
	}
	
	/// <summary>
	/// Caches the hash of "usePressed" once here, so onStay can test the key without hashing the
	/// string on every call.
	/// </summary>
	static void init(ref localInstanceData data)
	{
		data.triggered = false;
		data.usePressedKey = sHashString("usePressed");
	}
	
	/// <summary>
	/// Clears the old tips and the text buffer first so that only this one page shows. The page is
	/// two locale texts around the key name for an input type, shown for 2.0.
	/// </summary>
	static void showTips(bool pause)
	{
		sClearTips();
		
		sClearTipBuffer();
		
		sTipBufferAddLocaleText(42);
		sTipBufferAddKeyNameFromInputType(4096);
		sTipBufferAddLocaleText(43);
		sAddTipPageFromBuffer(2.0f);
		
		sDisplayTip(pause);
	}
	
	static void onEnter(ref localInstanceData data, IntPtr entity)
	{
		// Passing false displays the tip without freezing. No player check is made here, so any
		// entity that enters shows it.
		showTips(false);
	}
	
	static void onStay(ref localInstanceData data, IntPtr entity)
	{
		IntPtr player = sIsPlayer(entity);
		
		// triggered makes this fire once, even though onStay repeats while the player stays and
		// holds the key.
		if (!data.triggered && player!=IntPtr.Zero && sGameKeyExists(data.usePressedKey))
		{
			data.triggered = true;
		
			sReturnToLevelMenu();
			
			sHideTip();
		}
		
		return;
	}
	
	static void onExit(ref localInstanceData data, IntPtr entity)
	{
		IntPtr player = sIsPlayer(entity);
		
		// Only a player leaving hides the tip. Other entities leave it as it is.
		if (player!=IntPtr.Zero)
		{
			sHideTip();
		}

	}
}
