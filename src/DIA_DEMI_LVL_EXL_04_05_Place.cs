/*
 * Plays a one-time dialogue line when a player enters the trigger, unless the "BeenInRoom" game
 * key already existed when init ran. init must run first: it resets the shared static counter and
 * creates the two voice-over sound instances stored in localInstanceData. onEnter then uses the
 * counter to pick the first or second subtitle and voice-over pair. Each instance plays at most
 * once, because nothing ever clears opened.
 */
using System;
using System.Runtime.InteropServices;

#pragma warning disable CS0169

internal class DIA_DEMI_LVL_EXL_04_05_Place
{
	/// <summary>
	/// Static, so it is shared by every instance and reset by each init call. A value of 0 selects
	/// the first line, 1 selects the second, and 2 or more plays nothing.
	/// </summary>
	private static int counter;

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
	private static extern void sSoundInstancePlay(IntPtr instanceId, [MarshalAs(UnmanagedType.LPStruct), In] Vec3 pos, [MarshalAs(UnmanagedType.LPStruct), In] Vec3 forward);

	[DllImport("__Internal", EntryPoint = "sPlayerPlayerDialogue")]
	private static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);

	[DllImport("__Internal", EntryPoint = "sClearSubtitleBuffer")]
	private static extern void sClearSubtitleBuffer();

	[DllImport("__Internal", EntryPoint = "sSubtitleBufferAddLocaleText")]
	private static extern void sSubtitleBufferAddLocaleText(uint index);

	[DllImport("__Internal", EntryPoint = "sAddSubtitlePageFromBuffer")]
	private static extern void sAddSubtitlePageFromBuffer(float time);

	private static int getDataSize() => Marshal.SizeOf(typeof(localInstanceData));

	private static void init(ref localInstanceData data)
	{
		counter = 0;
		data.isOpen = false;
		data.opened = false;
		// The key is checked only here, so a key added after init does not stop playback.
		data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
		data.voiceOverS = sSoundManagerGenerateSoundInstance(@"DIA_DEMI_LVL_EXL_04.cws");
		data.voiceOverS2 = sSoundManagerGenerateSoundInstance(@"DIA_DEMI_LVL_EXL_05.cws");
	}
	
	private static void showSubtitles()
	{
		// Clearing both the page list and the buffer first means that only locale entry 60 is
		// shown, as one 3.5-second page.
		sClearSubtitles();
		sClearSubtitleBuffer();
		sSubtitleBufferAddLocaleText(60u);
		sAddSubtitlePageFromBuffer(3.5f);
		sDisplaySubtitle();
	}
	
	private static void showSubtitles2()
	{
		sClearSubtitles();
		sClearSubtitleBuffer();
		sSubtitleBufferAddLocaleText(61u);
		sAddSubtitlePageFromBuffer(3.5f);
		sDisplaySubtitle();
	}

	private static void onEnter(ref localInstanceData data, IntPtr entity)
	{
		IntPtr player = sIsPlayer(entity);

		// sIsPlayer returns zero for non-player entities. For example, on the first player entry
		// the counter goes from 0 to 1, and the _04 voice-over plays with subtitle 60.
		if (!data.beenInRoom && !data.opened && player.ToInt64() != 0)
			if (counter <= 0) {
				counter++;
				showSubtitles();
				sPlayerPlayerDialogue(entity, data.voiceOverS);
				data.isOpen = true;
				data.opened = true;
			} else if (counter <= 1) {
				counter++;
				showSubtitles2();
				sPlayerPlayerDialogue(entity, data.voiceOverS2);
				data.isOpen = true;
				data.opened = true;
			}
	}

	private static void onStay(ref localInstanceData data, IntPtr entity) { }

	/// <summary>
	/// Only isOpen is reset on exit, so opened keeps later entries from replaying.
	/// </summary>
	private static void onExit(ref localInstanceData data, IntPtr entity) => data.isOpen = false;

	public struct localInstanceData
	{
		public bool isOpen;
		public bool opened;
		public bool beenInRoom;
		public IntPtr voiceOverS;
		public IntPtr voiceOverS2;
		public IntPtr voiceOverS3;
	}

	public struct Vec3 { public float x, y, z; }
}
