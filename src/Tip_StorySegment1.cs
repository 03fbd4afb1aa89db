/*
 * Drives a triggered story voice-over with timed subtitles, talking to the host engine only
 * through native entry points. The host keeps a localInstanceData block per instance and passes it
 * by ref to every method, so all state lives there rather than in static fields. init must run
 * first, because it fills in the story-key hashes and sound-instance handles that the other
 * methods compare against and play. When a player entity enters or stays while the subtitle game
 * key exists, showSubtitles asks the engine for the latest story key, queues the matching timed
 * subtitle pages and starts the matching voice-over, once per instance. onStay then fades that
 * voice-over and hides the subtitles once the story-open key exists, and onExit only clears
 * isOpen.
 */
using System;
using System.Runtime.InteropServices;

class Tip_StorySegment1
{
	/// <summary>
	/// "__Internal" tells the runtime to resolve each of these symbols inside the running host
	/// executable rather than in a separate library, so all of them must be exported by the host.
	/// </summary>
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
	
	/// <summary>
	/// Story keys, game keys and the latest-story value are compared as these uint hashes, never as
	/// strings, so every name this class checks goes through this call.
	/// </summary>
	[DllImport("__Internal", EntryPoint = "sHashString")]
	private static extern uint sHashString(string str);
	
	[DllImport("__Internal", EntryPoint = "sGameKeyExists")]
	private static extern bool sGameKeyExists(uint textKey);
	
	[DllImport("__Internal", EntryPoint = "sSoundManagerGenerateSoundInstance")]
	private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);
	
	[DllImport("__Internal", EntryPoint = "sSoundInstancePlay")]
	private static extern void sSoundInstancePlay(IntPtr instanceId, [In][MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In][MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);
	
	[DllImport("__Internal", EntryPoint = "sSoundInstanceFadeOut")]
	private static extern void sSoundInstanceFadeOut(IntPtr instanceId, int time);
	
	/// <summary>
	/// Returns a hash that showSubtitles compares against the cached story keys to pick one
	/// voice-over branch; a value matching none of them selects the fallback branch.
	/// </summary>
	[DllImport("__Internal", EntryPoint = "sGetLatestStoryKey")]
	private static extern uint sGetLatestStoryKey();
	/// <summary>
	/// These three calls work as a unit: clear the buffer, add one locale text by index, then turn
	/// the buffer into a page with the given display time.
	/// </summary>
	[DllImport("__Internal", EntryPoint = "sClearSubtitleBuffer")]
	private static extern void sClearSubtitleBuffer();
	
	[DllImport("__Internal", EntryPoint = "sSubtitleBufferAddLocaleText")]
	private static extern void sSubtitleBufferAddLocaleText(uint index);
	
	[DllImport("__Internal", EntryPoint = "sAddSubtitlePageFromBuffer")]
	private static extern void sAddSubtitlePageFromBuffer(float time);
	
	/// <summary>
	/// Plain three-float vector passed to sSoundInstancePlay; showSubtitles only ever fills it with
	/// zeros for both the position and the forward direction.
	/// </summary>
	public struct Vec3
	{
		public float x;
		public float y;
		public float z;
	}
	
	/// <summary>
	/// Per-instance state owned by the host and handed to every method by ref, so changes made here
	/// persist between the enter, stay and exit callbacks.
	/// </summary>
	public struct localInstanceData
	{
		/// <summary>
		/// Set to -1 by init; no other method in this class reads or changes it.
		/// </summary>
		public float startTime;
		/// <summary>
		/// Set to true when the voice-over starts and back to false by onExit, so it tracks whether
		/// the player is inside after a start.
		/// </summary>
		public Boolean isOpen;
		/// <summary>
		/// One-shot guard: once true, neither onEnter nor onStay starts the voice-over again, and
		/// no method in this class clears it.
		/// </summary>
		public Boolean opened;
		/// <summary>
		/// Holds whether the BeenInRoom game key existed when init ran; it is not refreshed
		/// afterwards.
		/// </summary>
		public Boolean beenInRoom;
		/// <summary>
		/// Hash of the game key whose presence makes onStay fade out the current voice-over and
		/// hide the subtitles.
		/// </summary>
		public uint storyOpenKey;
		/// <summary>
		/// Each of these hashes is compared with sGetLatestStoryKey in showSubtitles to choose
		/// which subtitles and sound to play.
		/// </summary>
		public uint storyIntroKey;
		public uint storyWhite1Key;
		public uint storyWhite2Key;
		public uint storyWhite3Key;
		public uint storyBridgeB1Key;
		public uint storyBridgeB2Key;
		public uint storyDay1Key;
		public uint storyDay2Key;
		public uint storyDay3Key;
		public uint storyDay4Key;
		public uint storyNight1Key;
		public uint storyNight2Key;
		public uint storyNight3Key;
		public uint storyNight4Key;
		public uint storyBridgeA1Key;
		public uint storyBridgeA2Key;
		public uint storyDawn1Key;
		public uint storyDawn2Key;
		public uint storyDawn3Key;
		public uint storyDawn4Key;
		public uint storyStorm1Key;
		public uint storyStorm2Key;
		public uint storyStorm3Key;
		public uint storyStorm4Key;
		public uint storyTemple1Key;
		public uint storyTemple2Key;
		public uint subtitleActiveKey;
		/// <summary>
		/// Sound-instance handles created once in init and reused on every play, one per voice-over
		/// file.
		/// </summary>
		public IntPtr voiceOverIntroS;
		public IntPtr voiceOverWhite1S;
		public IntPtr voiceOverWhite2S;
		public IntPtr voiceOverWhite3S;
		public IntPtr voiceOverBridgeB1S;
		public IntPtr voiceOverBridgeB2S;
		public IntPtr voiceOverDay1S;
		public IntPtr voiceOverDay2S;
		public IntPtr voiceOverDay3S;
		public IntPtr voiceOverDay4S;
		public IntPtr voiceOverNight1S;
		public IntPtr voiceOverNight2S;
		public IntPtr voiceOverNight3S;
		public IntPtr voiceOverNight4S;
		public IntPtr voiceOverBridgeA1S;
		public IntPtr voiceOverBridgeA2S;
		public IntPtr voiceOverDawn1S;
		public IntPtr voiceOverDawn2S;
		public IntPtr voiceOverDawn3S;
		public IntPtr voiceOverDawn4S;
		public IntPtr voiceOverStorm1S;
		public IntPtr voiceOverStorm2S;
		public IntPtr voiceOverStorm3S;
		public IntPtr voiceOverStorm4S;
		public IntPtr voiceOverTemple1S;
		public IntPtr voiceOverTemple2S;
		/// <summary>
		/// Handle of the voice-over most recently started by showSubtitles, or IntPtr.Zero when
		/// none was chosen; onStay fades it out through this handle.
		/// </summary>
		public IntPtr voiceOverCurrent;
	}

	
	/// <summary>
	/// Reports the size of localInstanceData as laid out by the marshaller, which is the block size
	/// the per-instance data takes.
	/// </summary>
	private static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }
	/// <summary>
	/// Fills the data block before any callback uses it: the flags, then the key hashes, then the
	/// sound instances, then the subtitle key. Each hash and sound instance is created once here,
	/// so the callbacks avoid hashing strings or creating instances per frame.
	/// </summary>
	private static void init(ref localInstanceData data)
	{
		//Content
		data.startTime = -1;
		// Both flags start false, so the first qualifying enter or stay call can start the
		// voice-over.
		data.isOpen = false;
		data.opened = false;
		//Cache StoryVar keys
		data.storyOpenKey = sHashString("StoryOpen");
		data.storyIntroKey = sHashString("Introduction");
		data.storyWhite1Key = sHashString("White1");
		data.storyWhite2Key = sHashString("White2");
		data.storyWhite3Key = sHashString("White3");
		data.storyBridgeB1Key = sHashString("BridgeB1");
		data.storyBridgeB2Key = sHashString("BridgeB2");
		data.storyDay1Key = sHashString("Day1");
		data.storyDay2Key = sHashString("Day2");
		data.storyDay3Key = sHashString("Day3");
		data.storyDay4Key = sHashString("Day4");
		data.storyNight1Key = sHashString("Night1");
		data.storyNight2Key = sHashString("Night2");
		data.storyNight3Key = sHashString("Night3");
		data.storyNight4Key = sHashString("Night4");
		data.storyBridgeA1Key = sHashString("BridgeA1");
		data.storyBridgeA2Key = sHashString("BridgeA2");
		data.storyDawn1Key = sHashString("Dawn1");
		data.storyDawn2Key = sHashString("Dawn2");
		data.storyDawn3Key = sHashString("Dawn3");
		data.storyDawn4Key = sHashString("Dawn4");
		data.storyStorm1Key = sHashString("Storm1");
		data.storyStorm2Key = sHashString("Storm2");
		data.storyStorm3Key = sHashString("Storm3");
		data.storyStorm4Key = sHashString("Storm4");
		data.storyTemple1Key = sHashString("Temple1");
		// The hashed name here is Temple45, so the Temple2 branch in showSubtitles fires when the
		// latest story key equals the hash of Temple45.
		data.storyTemple2Key = sHashString("Temple45");
		
		//load BeenInRoom
		data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
		
		//Cache sounds
		data.voiceOverIntroS = sSoundManagerGenerateSoundInstance("STORY_VOICE01_INTRO.cws");
		// Each path names a sound file that the sound manager turns into a reusable instance
		// handle stored in the matching field.
		data.voiceOverWhite1S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_WHITE1.cws");
		data.voiceOverWhite2S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_WHITE2.cws");
		data.voiceOverWhite3S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_WHITE3.cws");
		data.voiceOverBridgeB1S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_BRIDGEB1.cws");
		data.voiceOverBridgeB2S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_BRIDGEB2.cws");
		data.voiceOverDay1S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_DAY1.cws");
		data.voiceOverDay2S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_DAY2.cws");
		data.voiceOverDay3S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_DAY3.cws");
		data.voiceOverDay4S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_DAY4.cws");
		data.voiceOverNight1S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_NIGHT1.cws");
		data.voiceOverNight2S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_NIGHT2.cws");
		data.voiceOverNight3S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_NIGHT3.cws");
		data.voiceOverNight4S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_NIGHT4.cws");
		data.voiceOverBridgeA1S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_BRIDGEA1.cws");
		data.voiceOverBridgeA2S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_BRIDGEA2.cws");
		data.voiceOverDawn1S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_DAWN1.cws");
		data.voiceOverDawn2S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_DAWN2.cws");
		data.voiceOverDawn3S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_DAWN3.cws");
		data.voiceOverDawn4S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_DAWN4.cws");
		data.voiceOverStorm1S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_STORM1.cws");
		data.voiceOverStorm2S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_STORM2.cws");
		data.voiceOverStorm3S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_STORM3.cws");
		data.voiceOverStorm4S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_STORM4.cws");
		data.voiceOverTemple1S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_TEMPLE1.cws");
		data.voiceOverTemple2S = sSoundManagerGenerateSoundInstance("STORY_VOICE01_TEMPLE2.cws");
		// Starts empty so onStay's fade check is skipped until showSubtitles actually selects a
		// voice-over.
		data.voiceOverCurrent = IntPtr.Zero;
		
		// The enter and stay checks pass this hash to sGameKeyExists on every call.
		data.subtitleActiveKey = sHashString("StorySubtitleActive");
	}
	
	/// <summary>
	/// Chooses one story branch from the latest story key and, for it, queues subtitle pages in
	/// order, shows them and plays the matching voice-over, recording its handle in
	/// voiceOverCurrent. Every branch follows the same order: queue all pages, call
	/// sDisplaySubtitle, then play the sound, so text and audio start together.
	/// </summary>
	private static void showSubtitles(ref localInstanceData data)
	{
		// Drops any pages left from an earlier call, so only the pages queued below are shown.
		sClearSubtitles();
		// Both vectors stay at zero and are passed unchanged to every sSoundInstancePlay call in
		// this method.
		Vec3 pos;
		pos.x = 0;
		pos.y = 0;
		pos.z = 0;
		Vec3 fwd;
		fwd.x = 0;
		fwd.y = 0;
		fwd.z = 0;
		// Read once and compared against each cached key in turn; only the first matching branch
		// runs.
		uint LatestStory = sGetLatestStoryKey();
		// Unlike the later branches, the intro passes each page's duration directly: 4.5 + 3.25 +
		// 4.75 + 4.0 + 2.25 + 5.5 gives a total of 24.25.
		if (LatestStory == data.storyIntroKey)
		{
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(91);
			sAddSubtitlePageFromBuffer(4.5f);
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(92);
			sAddSubtitlePageFromBuffer(3.25f);
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(93);
			sAddSubtitlePageFromBuffer(4.75f);
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(94);
			sAddSubtitlePageFromBuffer(4.0f);
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(95);
			sAddSubtitlePageFromBuffer(2.25f);
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(96);
			sAddSubtitlePageFromBuffer(5.5f);
			
			sDisplaySubtitle();
			// Playing after sDisplaySubtitle keeps the sound from starting before the pages are on
			// screen.
			sSoundInstancePlay(data.voiceOverIntroS, pos, fwd);
			
			// Recording the handle lets onStay fade out exactly this voice-over later.
			data.voiceOverCurrent = data.voiceOverIntroS;
		}
		else if (LatestStory == data.storyWhite1Key)
		{
			// From here on, each page is written as an absolute cue time, and curTime holds the
			// end time of the previous page, so each duration is the cue minus curTime.
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(99);
			// With curTime at 0 the first page lasts 6; curTime then becomes 6, so the next page
			// lasts 14 - 6 = 8.
			sAddSubtitlePageFromBuffer(6 - curTime);
			curTime = 6;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(100);
			sAddSubtitlePageFromBuffer(14 - curTime);
			curTime = 14;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(101);
			sAddSubtitlePageFromBuffer(21 - curTime);
			curTime = 21;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(102);
			sAddSubtitlePageFromBuffer(26.5f - curTime);
			curTime = 26.5f;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(103);
			sAddSubtitlePageFromBuffer(34 - curTime);
			curTime = 34;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(104);
			sAddSubtitlePageFromBuffer(41 - curTime);
			curTime = 41;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(105);
			sAddSubtitlePageFromBuffer(48 - curTime);
			curTime = 48;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(106);
			sAddSubtitlePageFromBuffer(53 - curTime);
			curTime = 53;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(107);
			// Last page of this branch: 62 - 53 = 9, so the nine pages together span 62, matching
			// the final cue time.
			sAddSubtitlePageFromBuffer(62 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverWhite1S, pos, fwd);
			
			data.voiceOverCurrent = data.voiceOverWhite1S;
		}
		else if (LatestStory == data.storyWhite2Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(263);
			sAddSubtitlePageFromBuffer(7 - curTime);
			curTime = 7;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(264);
			sAddSubtitlePageFromBuffer(13 - curTime);
			curTime = 13;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(265);
			sAddSubtitlePageFromBuffer(22 - curTime);
			curTime = 22;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(266);
			sAddSubtitlePageFromBuffer(31 - curTime);
			curTime = 31;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(267);
			sAddSubtitlePageFromBuffer(35 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverWhite2S, pos, fwd);
			
			data.voiceOverCurrent = data.voiceOverWhite2S;
		}
		else if (LatestStory == data.storyWhite3Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(270);
			sAddSubtitlePageFromBuffer(7 - curTime);
			curTime = 7;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(271);
			sAddSubtitlePageFromBuffer(14 - curTime);
			curTime = 14;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(272);
			sAddSubtitlePageFromBuffer(23 - curTime);
			curTime = 23;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(273);
			sAddSubtitlePageFromBuffer(32 - curTime);
			curTime = 32;
			
			// This last page uses literal text rather than a locale index, lasting 37 - 32 = 5
			// after the four buffered pages.
			sAddSubtitlePage("As long as I can return here to think, I should be fine.", 37 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverWhite3S, pos, fwd);
			
			data.voiceOverCurrent = data.voiceOverWhite3S;
		}
		else if (LatestStory == data.storyBridgeB1Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(124);
			// Same cue pattern: pages last 4, then 9 - 4 = 5, then 21 - 9 = 12, then 8, then 7,
			// for a total of 36.
			sAddSubtitlePageFromBuffer(4 - curTime);
			curTime = 4;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(125);
			sAddSubtitlePageFromBuffer(9 - curTime);
			curTime = 9;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(126);
			sAddSubtitlePageFromBuffer(21 - curTime);
			curTime = 21;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(127);
			sAddSubtitlePageFromBuffer(29 - curTime);
			curTime = 29;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(128);
			sAddSubtitlePageFromBuffer(36 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverBridgeB1S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverBridgeB1S;
		}
		else if (LatestStory == data.storyBridgeB2Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(131);
			sAddSubtitlePageFromBuffer(7 - curTime);
			curTime = 7;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(132);
			sAddSubtitlePageFromBuffer(12 - curTime);
			curTime = 12;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(133);
			sAddSubtitlePageFromBuffer(22 - curTime);
			curTime = 22;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(134);
			// Cue times may be fractional: 30.5 - 22 = 8.5, and the next page then lasts 35 - 30.5
			// = 4.5.
			sAddSubtitlePageFromBuffer(30.5f - curTime);
			curTime = 30.5f;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(135);
			sAddSubtitlePageFromBuffer(35 - curTime);
			curTime = 35;
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverBridgeB2S, pos, fwd);
			
			data.voiceOverCurrent = data.voiceOverBridgeB2S;
		}
		else if (LatestStory == data.storyDay1Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(138);
			sAddSubtitlePageFromBuffer(8 - curTime);
			curTime = 8;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(139);
			sAddSubtitlePageFromBuffer(13 - curTime);
			curTime = 13;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(140);
			sAddSubtitlePageFromBuffer(19 - curTime);
			curTime = 19;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(141);
			sAddSubtitlePageFromBuffer(26 - curTime);
			curTime = 26;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(142);
			sAddSubtitlePageFromBuffer(35 - curTime);
			curTime = 35;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(143);
			sAddSubtitlePageFromBuffer(41 - curTime);
			curTime = 41;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(144);
			sAddSubtitlePageFromBuffer(51 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverDay1S, pos, fwd);
			
			data.voiceOverCurrent = data.voiceOverDay1S;
		}
		else if (LatestStory == data.storyDay2Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(147);
			sAddSubtitlePageFromBuffer(8 - curTime);
			curTime = 8;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(148);
			sAddSubtitlePageFromBuffer(14 - curTime);
			curTime = 14;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(149);
			sAddSubtitlePageFromBuffer(21 - curTime);
			curTime = 21;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(150);
			sAddSubtitlePageFromBuffer(31 - curTime);
			curTime = 31;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(151);
			sAddSubtitlePageFromBuffer(41 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverDay2S, pos, fwd);
			
			data.voiceOverCurrent = data.voiceOverDay2S;
		}
		else if (LatestStory == data.storyDay3Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(154);
			sAddSubtitlePageFromBuffer(10 - curTime);
			curTime = 10;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(155);
			sAddSubtitlePageFromBuffer(15 - curTime);
			curTime = 15;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(156);
			sAddSubtitlePageFromBuffer(23 - curTime);
			curTime = 23;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(157);
			sAddSubtitlePageFromBuffer(32 - curTime);
			curTime = 32;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(158);
			sAddSubtitlePageFromBuffer(45 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverDay3S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverDay3S;
		}
		else if (LatestStory == data.storyNight1Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(231);
			sAddSubtitlePageFromBuffer(11 - curTime);
			curTime = 11;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(232);
			sAddSubtitlePageFromBuffer(22 - curTime);
			curTime = 22;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(233);
			sAddSubtitlePageFromBuffer(31 - curTime);
			curTime = 31;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(234);
			sAddSubtitlePageFromBuffer(38 - curTime);
			curTime = 38;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(235);
			sAddSubtitlePageFromBuffer(47 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverNight1S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverNight1S;
		}
		else if (LatestStory == data.storyNight2Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(238);
			sAddSubtitlePageFromBuffer(9 - curTime);
			curTime = 9;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(239);
			sAddSubtitlePageFromBuffer(17 - curTime);
			curTime = 17;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(240);
			sAddSubtitlePageFromBuffer(27 - curTime);
			curTime = 27;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(241);
			sAddSubtitlePageFromBuffer(37 - curTime);
			curTime = 37;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(242);
			sAddSubtitlePageFromBuffer(48 - curTime);
			curTime = 48;
			
			// Literal text page added after five buffered pages, lasting 53 - 48 = 5.
			sAddSubtitlePage("help me forget, I almost wish it worked better.", 53 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverNight2S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverNight2S;
		}
		else if (LatestStory == data.storyNight3Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(246);
			sAddSubtitlePageFromBuffer(8 - curTime);
			curTime = 8;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(247);
			sAddSubtitlePageFromBuffer(18 - curTime);
			curTime = 18;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(248);
			sAddSubtitlePageFromBuffer(28 - curTime);
			curTime = 28;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(249);
			sAddSubtitlePageFromBuffer(33 - curTime);
			curTime = 33;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(250);
			sAddSubtitlePageFromBuffer(41 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverNight3S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverNight3S;
		}
		else if (LatestStory == data.storyBridgeA1Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(110);
			sAddSubtitlePageFromBuffer(6 - curTime);
			curTime = 6;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(111);
			sAddSubtitlePageFromBuffer(13 - curTime);
			curTime = 13;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(112);
			sAddSubtitlePageFromBuffer(21 - curTime);
			curTime = 21;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(113);
			sAddSubtitlePageFromBuffer(30 - curTime);
			curTime = 30;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(114);
			sAddSubtitlePageFromBuffer(38 - curTime);
			curTime = 38;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(115);
			sAddSubtitlePageFromBuffer(43 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverBridgeA1S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverBridgeA1S;
		}
		else if (LatestStory == data.storyBridgeA2Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(118);
			sAddSubtitlePageFromBuffer(9 - curTime);
			curTime = 9;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(119);
			sAddSubtitlePageFromBuffer(15 - curTime);
			curTime = 15;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(120);
			sAddSubtitlePageFromBuffer(23 - curTime);
			curTime = 23;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(121);
			sAddSubtitlePageFromBuffer(33 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverBridgeA2S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverBridgeA2S;
		}
		else if (LatestStory == data.storyDawn1Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(171);
			sAddSubtitlePageFromBuffer(9 - curTime);
			curTime = 9;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(172);
			sAddSubtitlePageFromBuffer(18 - curTime);
			curTime = 18;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(173);
			sAddSubtitlePageFromBuffer(29 - curTime);
			curTime = 29;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(174);
			sAddSubtitlePageFromBuffer(39 - curTime);
			curTime = 39;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(175);
			sAddSubtitlePageFromBuffer(44 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverDawn1S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverDawn1S;
		}
		else if (LatestStory == data.storyDawn2Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(178);
			sAddSubtitlePageFromBuffer(9 - curTime);
			curTime = 9;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(179);
			sAddSubtitlePageFromBuffer(18 - curTime);
			curTime = 18;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(180);
			sAddSubtitlePageFromBuffer(29 - curTime);
			curTime = 29;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(181);
			sAddSubtitlePageFromBuffer(37 - curTime);
			curTime = 37;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(182);
			sAddSubtitlePageFromBuffer(45 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverDawn2S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverDawn2S;
		}
		else if (LatestStory == data.storyDawn3Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(185);
			sAddSubtitlePageFromBuffer(8 - curTime);
			curTime = 8;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(186);
			sAddSubtitlePageFromBuffer(17 - curTime);
			curTime = 17;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(187);
			sAddSubtitlePageFromBuffer(27 - curTime);
			curTime = 27;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(188);
			sAddSubtitlePageFromBuffer(35 - curTime);
			curTime = 35;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(189);
			sAddSubtitlePageFromBuffer(41 - curTime);
			curTime = 41;
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverDawn3S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverDawn3S;
		}
		else if (LatestStory == data.storyStorm1Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(200);
			sAddSubtitlePageFromBuffer(8 - curTime);
			curTime = 8;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(201);
			sAddSubtitlePageFromBuffer(17 - curTime);
			curTime = 17;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(202);
			sAddSubtitlePageFromBuffer(25 - curTime);
			curTime = 25;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(203);
			sAddSubtitlePageFromBuffer(30 - curTime);
			curTime = 30;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(204);
			sAddSubtitlePageFromBuffer(37 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverStorm1S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverStorm1S;
		}
		else if (LatestStory == data.storyStorm2Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(207);
			sAddSubtitlePageFromBuffer(7 - curTime);
			curTime = 7;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(208);
			sAddSubtitlePageFromBuffer(11 - curTime);
			curTime = 11;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(209);
			sAddSubtitlePageFromBuffer(18 - curTime);
			curTime = 18;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(210);
			sAddSubtitlePageFromBuffer(24 - curTime);
			curTime = 24;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(211);
			sAddSubtitlePageFromBuffer(35 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverStorm2S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverStorm2S;
		}
		else if (LatestStory == data.storyStorm3Key)
		{
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(214);
			sAddSubtitlePageFromBuffer(7 - curTime);
			curTime = 7;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(215);
			sAddSubtitlePageFromBuffer(16 - curTime);
			curTime = 16;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(216);
			sAddSubtitlePageFromBuffer(26 - curTime);
			curTime = 26;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(217);
			sAddSubtitlePageFromBuffer(36 - curTime);
			curTime = 36;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(218);
			sAddSubtitlePageFromBuffer(43 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverStorm3S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverStorm3S;
		}
		else if (LatestStory == data.storyTemple1Key)
		{
			// Three pages: 6, then 9 - 6 = 3, then 18 - 9 = 9, for a total of 18.
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(282);
			sAddSubtitlePageFromBuffer(6 - curTime);
			curTime = 6;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(283);
			sAddSubtitlePageFromBuffer(9 - curTime);
			curTime = 9;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(284);
			sAddSubtitlePageFromBuffer(18 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverTemple1S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverTemple1S;
		}
		else if (LatestStory == data.storyTemple2Key)
		{
			// Nine pages whose cues run up to 42; for example 28 - 26 gives a 2-unit page between
			// 26 and 28.
			float curTime = 0;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(285);
			sAddSubtitlePageFromBuffer(6 - curTime);
			curTime = 6;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(286);
			sAddSubtitlePageFromBuffer(9 - curTime);
			curTime = 9;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(287);
			sAddSubtitlePageFromBuffer(13 - curTime);
			curTime = 13;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(288);
			sAddSubtitlePageFromBuffer(18 - curTime);
			curTime = 18;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(289);
			sAddSubtitlePageFromBuffer(26 - curTime);
			curTime = 26;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(290);
			sAddSubtitlePageFromBuffer(28 - curTime);
			curTime = 28;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(291);
			sAddSubtitlePageFromBuffer(32 - curTime);
			curTime = 32;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(292);
			sAddSubtitlePageFromBuffer(37 - curTime);
			curTime = 37;
			
			sClearSubtitleBuffer();
			sSubtitleBufferAddLocaleText(293);
			sAddSubtitlePageFromBuffer(42 - curTime);
			
			sDisplaySubtitle();
			sSoundInstancePlay(data.voiceOverTemple2S, pos, fwd);
			data.voiceOverCurrent = data.voiceOverTemple2S;
		}
		else
		{
			// No story key matched, so no pages are displayed or sound played, and the zero handle
			// keeps onStay from fading anything.
			data.voiceOverCurrent = IntPtr.Zero;
		}
	}
	
	/// <summary>
	/// Starts the voice-over the first time a player entity enters while the subtitle game key
	/// exists; later entries do nothing once opened is set.
	/// </summary>
	private static void onEnter(ref localInstanceData data, IntPtr entity)
    {
		// A non-zero pointer from sIsPlayer is taken as meaning the entity is the player; zero
		// means any other entity.
		IntPtr isplayer = sIsPlayer(entity);
		// All three conditions are needed: the subtitle key must exist, this instance must not
		// have opened yet, and the entity must be the player.
		if (sGameKeyExists(data.subtitleActiveKey) && data.opened == false && isplayer.ToInt64() != 0)
		{
			// We only play the intial cutscene if we haven't opened before.
			showSubtitles(ref data);
			// Setting opened after showSubtitles makes this block one-shot for the lifetime of
			// this data, even if showSubtitles chose no branch.
			data.isOpen = true;
			data.opened = true;
		}
    }
	
	/// <summary>
	/// Repeats the enter check so the voice-over still starts if the subtitle key appears while the
	/// player is already inside, then handles the fade-out.
	/// </summary>
	private static void onStay(ref localInstanceData data, IntPtr entity)
    {
		IntPtr isplayer = sIsPlayer(entity);
		//Check if the subtitle is active, and the intial cutscene hasn't been played yet.
		if (sGameKeyExists(data.subtitleActiveKey) && data.opened == false && isplayer.ToInt64() != 0)
		{
			// We only play the intial cutscene if we haven't opened before.
			showSubtitles(ref data);
			data.isOpen = true;
			data.opened = true;
		}
		//Stop sound once the story has been opened
		if (sGameKeyExists(data.storyOpenKey) && data.voiceOverCurrent != IntPtr.Zero)
		{
			// This check does not test the entity or opened, and voiceOverCurrent is not cleared
			// here, so the fade and hide repeat on every stay call while the story-open key exists
			// and a handle is set.
			sSoundInstanceFadeOut(data.voiceOverCurrent, 250);
			sHideSubtitle();
		}
    }
	
	/// <summary>
	/// Only clears isOpen; opened stays true, so leaving and re-entering does not replay the
	/// voice-over.
	/// </summary>
	private static void onExit(ref localInstanceData data, IntPtr entity)
    {
		data.isOpen = false;
    }
}
