/*
 * Plays a voice-over line with a subtitle the first time the player enters this trigger, unless
 * the saved key checked in init already exists. init fills the per-instance data, onEnter checks
 * it and plays the line, and onExit clears the isOpen flag.
 */
using System;
using System.Runtime.InteropServices;

class DIA_DEMI_LVL_EXL_10_WhereHere
{

	static int counter;

	#region DLLImport
	[DllImport("__Internal")] static extern IntPtr sIsPlayer(IntPtr player);
	[DllImport("__Internal")] static extern bool sInteruptable(IntPtr player);
	[DllImport("__Internal")] static extern void sClearSubtitles();
	[DllImport("__Internal")] static extern void sAddSubtitlePage(string text, float time);
	[DllImport("__Internal")] static extern void sDisplaySubtitle();
	[DllImport("__Internal")] static extern void sHideSubtitle();
	[DllImport("__Internal")] static extern uint sHashString(string str);
	[DllImport("__Internal")] static extern bool sGameKeyExists(uint textKey);
	[DllImport("__Internal")] static extern IntPtr sSoundManagerGenerateSoundInstance(string path);
	[DllImport("__Internal")] static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);
	[DllImport("__Internal")] static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);
	[DllImport("__Internal")] static extern void sClearSubtitleBuffer();
	[DllImport("__Internal")] static extern void sSubtitleBufferAddLocaleText(uint index);
	[DllImport("__Internal")] static extern void sAddSubtitlePageFromBuffer(float time);
	#endregion

	#region struct_declarations
	public struct Vec3 {
		public float x, y, z;
	}

	public struct localInstanceData {
		public bool isOpen;
		public bool opened;
		public bool beenInRoom;

		public IntPtr voiceOverS;
	}

	#endregion


	/// <summary>
	/// Returns the marshalled byte size of localInstanceData, the struct that init and the trigger
	/// callbacks receive by reference.
	/// </summary>
	static int getDataSize() {
		return Marshal.SizeOf(typeof(localInstanceData));
	}

	/// <summary>
	/// beenInRoom is read only here, so a key created after init does not change this instance's
	/// behaviour.
	/// </summary>
	static void init(ref localInstanceData data) {

		data.isOpen = false;
		data.opened = false;

		data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
		data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_10.cws");
	}


	/// <summary>
	/// Both the page list and the text buffer are cleared first, so the page holds only locale
	/// entry 70, shown for 4.2.
	/// </summary>
	static void showSubtitles() {
		sClearSubtitles();
		sClearSubtitleBuffer();
		sSubtitleBufferAddLocaleText(70);
		sAddSubtitlePageFromBuffer(4.2f);
		sDisplaySubtitle();
	}


	static void onEnter(ref localInstanceData data, IntPtr entity) {

		// Put action here for when Player touches Trigger					
		IntPtr isPlayer = sIsPlayer(entity);

		// A zero result from sIsPlayer skips other entities, and because opened is never reset,
		// the line plays at most once per instance.
		if (!data.beenInRoom && !data.opened && isPlayer.ToInt64() != 0) {
			showSubtitles();
			sPlayerPlayerDialogue(entity, data.voiceOverS);
			data.isOpen = true;
			data.opened = true;
		}
	}
	static void onStay(ref localInstanceData data, IntPtr entity) {
	}

	/// <summary>
	/// Leaves opened set, so entering again does not replay the line.
	/// </summary>
	static void onExit(ref localInstanceData data, IntPtr entity) {
		// Put action here for when Player stops touching Trigger
		data.isOpen = false;
	}

}
