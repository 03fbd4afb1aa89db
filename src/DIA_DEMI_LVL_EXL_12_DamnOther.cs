/*
 * Shows two subtitle pages and plays a voice-over on the entity entering a trigger, at most once
 * per instance data block. getDataSize reports the size of the per-instance block, which init
 * fills and onEnter, onStay and onExit take by reference. onEnter acts only when all of these
 * hold: the game key hashed from "OhDamnTrig" exists, the one from "OhDamnTrigDiss" does not,
 * "BeenInRoom" was absent at init, nothing has played yet for this block, and sIsPlayer returns
 * non-zero for the entity.
 */
using System;
using System.Runtime.InteropServices;

class DIA_DEMI_LVL_EXL_12_DamnOther
{
	private static int counter = 0;
	/// <summary>
	/// Both keys are hashed once when the class loads, so onEnter can reuse them instead of
	/// rehashing on every entry.
	/// </summary>
	private static uint key = sHashString("OhDamnTrig");
	private static uint key2 = sHashString("OhDamnTrigDiss");

	[DllImport("__Internal", EntryPoint = "sIsPlayer")]
	private static extern IntPtr sIsPlayer(IntPtr player);

	[DllImport("__Internal", EntryPoint = "sInteruptable")]
	private static extern bool sInteruptable(IntPtr player);

	[DllImport("__Internal", EntryPoint = "sClearSubtitles")]
	private static extern void sClearSubtitles();

	[DllImport("__Internal", EntryPoint = "sAddSubtitlePage")]
	private static extern void sAddSubtitlePage(string text, float time);

	[DllImport("__Internal", EntryPoint = "sDisplaySubtitle")]
	private static extern void sDisplaySubtitle();

	[DllImport("__Internal", EntryPoint = "sHideSubtitle")]
	private static extern void sHideSubtitle();

	[DllImport("__Internal", EntryPoint = "sHashString")]
	private static extern uint sHashString(string str);

	[DllImport("__Internal", EntryPoint = "sGameKeyExists")]
	private static extern bool sGameKeyExists(uint textKey);

	[DllImport("__Internal", EntryPoint = "sSoundManagerGenerateSoundInstance")]
	private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);

	[DllImport("__Internal", EntryPoint = "sSoundInstancePlay")]
	private static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

	[DllImport("__Internal", EntryPoint = "sPlayerPlayerDialogue")]
	private static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);

	[DllImport("__Internal", EntryPoint = "sClearSubtitleBuffer")]
	private static extern void sClearSubtitleBuffer();

	[DllImport("__Internal", EntryPoint = "sSubtitleBufferAddLocaleText")]
	private static extern void sSubtitleBufferAddLocaleText(uint index);

	[DllImport("__Internal", EntryPoint = "sAddSubtitlePageFromBuffer")]
	private static extern void sAddSubtitlePageFromBuffer(float time);

	public struct Vec3
	{
		public float x;
		public float y;
		public float z;

	}

	/// <summary>
	/// isOpen tracks whether the entity is currently inside the trigger. opened becomes true after
	/// the first playback and stays true.
	/// </summary>
	public struct localInstanceData
	{
		public bool isOpen;
		public bool opened;
		public bool beenInRoom;
		public IntPtr voiceOverS;
	}

	private static int getDataSize()
	{
		// Marshal.SizeOf returns the unmanaged size, which can differ from the managed layout
		// because bool marshals as four bytes by default.
		return Marshal.SizeOf(typeof(localInstanceData));
	}

	private static void init(ref localInstanceData data)
	{
		data.isOpen = false;
		data.opened = false;
		// beenInRoom is read only here, so a "BeenInRoom" key set after init does not block the
		// dialogue for this block.
		data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
		data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_12.cws");
	}

	private static void showSubtitles()
	{
		// The sequence builds a buffered locale text page for 3.2 seconds, then an empty page for
		// 0.2 seconds, then a second buffered page for 3.2 seconds, about 6.6 seconds in total.
		sClearSubtitles();
		sClearSubtitleBuffer();
		sSubtitleBufferAddLocaleText(63);
		sAddSubtitlePageFromBuffer(3.2f);
		sAddSubtitlePage(string.Empty, 0.2f);
		sClearSubtitleBuffer();
		sSubtitleBufferAddLocaleText(74);
		sAddSubtitlePageFromBuffer(3.2f);
		sDisplaySubtitle();
	}

	private static void onEnter(ref localInstanceData data, IntPtr entity)
	{
		bool hasChangedLevel = sGameKeyExists(key);
		bool trigReDisslevel = sGameKeyExists(key2);
		IntPtr isPlayer = sIsPlayer(entity);
		if (!trigReDisslevel)
		{
			// The result of sIsPlayer is tested as a pointer against zero.
			if (hasChangedLevel && !data.beenInRoom && !data.opened && isPlayer.ToInt64() != 0)
			{
				showSubtitles();

				sPlayerPlayerDialogue(entity, data.voiceOverS);

				data.isOpen = true;
				data.opened = true;
			}
		}
	}

	private static void onStay(ref localInstanceData data, IntPtr entity)
	{
	}

	private static void onExit(ref localInstanceData data, IntPtr entity)
	{
		// Only isOpen is reset here, so opened stays true and re-entering the trigger does not
		// replay the dialogue.
		data.isOpen = false;
	}

}
