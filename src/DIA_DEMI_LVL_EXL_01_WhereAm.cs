/*
 * Plays a one-shot voice-over with subtitles for a trigger volume through native engine calls.
 * init fills a per-instance localInstanceData; onEnter and onStay then test the same conditions
 * and, on the first pass that meets them, build subtitles and play the voice-over on the entity.
 * opened stays set afterwards, so the dialogue fires at most once per instance.
 */
using System;
using System.Runtime.InteropServices;

internal class DIA_DEMI_LVL_EXL_01_WhereAm
{
    [DllImport("__Internal", EntryPoint = "sIsPlayer")]
    static extern IntPtr sIsPlayer(IntPtr player);
    
	[DllImport("__Internal", EntryPoint = "sInteruptable")]
    static extern bool sInteruptable(IntPtr player);
    
    [DllImport("__Internal", EntryPoint = "sClearSubtitles")]
	static extern void sClearSubtitles();
    
    [DllImport("__Internal", EntryPoint = "sAddSubtitlePage")]
	static extern void sAddSubtitlePage(string text, float time);
    
    [DllImport("__Internal", EntryPoint = "sDisplaySubtitle")]
	static extern void sDisplaySubtitle();
    
    [DllImport("__Internal", EntryPoint = "sHideSubtitle")]
    static extern void sHideSubtitle();
    
	[DllImport("__Internal", EntryPoint = "sHashString")]
	static extern uint sHashString(string str);
    
	[DllImport("__Internal", EntryPoint = "sGameKeyExists")]
    static extern bool sGameKeyExists(uint textKey);
    
    [DllImport("__Internal", EntryPoint = "sSoundManagerGenerateSoundInstance")]
    static extern IntPtr sSoundManagerGenerateSoundInstance(string path);
    
    [DllImport("__Internal", EntryPoint = "sSoundInstancePlay")]
    static extern void sSoundInstancePlay(IntPtr instanceId, [In][MarshalAs(UnmanagedType.LPStruct)]Vec3 pos, [In][MarshalAs(UnmanagedType.LPStruct)]Vec3 forward);
    
    [DllImport("__Internal", EntryPoint = "sPlayerPlayerDialogue")]
    static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);
    
    [DllImport("__Internal", EntryPoint = "sClearSubtitleBuffer")]
	static extern void sClearSubtitleBuffer();
    
    [DllImport("__Internal", EntryPoint = "sSubtitleBufferAddLocaleText")]
	static extern void sSubtitleBufferAddLocaleText(uint index);
    
    [DllImport("__Internal", EntryPoint = "sAddSubtitlePageFromBuffer")]
	static extern void sAddSubtitlePageFromBuffer(float time);
    
    static int counter = 0;

    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    }
    
    /// <summary>
    /// Per-instance state passed by reference to every callback; opened latches after the first
    /// playback, while isOpen is true only from that playback until exit.
    /// </summary>
    public struct localInstanceData
    {
        public bool isOpen;
        public bool opened;
        public bool beenInRoom;
        public IntPtr voiceOverS;
        public uint voiceDelayKey;
    };

    /// <summary>
    /// Marshalled size, not managed size: each bool marshals as four bytes by default.
    /// </summary>
    private static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    private static void init(ref localInstanceData data)
    {
        data.isOpen = false;
        data.opened = false;
        // Read once here, so a BeenInRoom key set later does not block the dialogue for this
        // instance.
        data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
        data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_01.cws");
        data.voiceDelayKey = sHashString("IntroVoiceDelay");
    }

    private static void showSubtitles()
    {
        sClearSubtitles();
        sClearSubtitleBuffer();
        // An empty page for 2.0 seconds comes first, then localized text 57 for 5.2 seconds;
        // clearing both display and buffer beforehand stops earlier pages from being appended.
        sAddSubtitlePage("", 2.0f);
        sSubtitleBufferAddLocaleText(57);
        sAddSubtitlePageFromBuffer(5.2f);
        sDisplaySubtitle();
    }

    private static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        IntPtr player = sIsPlayer(entity);
        // The delay key must exist, the room must not have been visited at init, the dialogue must
        // not have played, and sIsPlayer must return a non-zero handle.
        if (sGameKeyExists(data.voiceDelayKey)&&!data.beenInRoom&&!data.opened && player.ToInt64() != 0)
        {
            showSubtitles();
            sPlayerPlayerDialogue(entity, data.voiceOverS);
            data.isOpen = true;
            data.opened = true;
        }
    }

    private static void onStay(ref localInstanceData data, IntPtr entity)
    {
        IntPtr player = sIsPlayer(entity);
        // Same check as onEnter, so the dialogue still starts if the delay key appears while the
        // player is already inside.
        if (sGameKeyExists(data.voiceDelayKey)&&!data.beenInRoom&&!data.opened && player.ToInt64() != 0)
        {
            showSubtitles();
            sPlayerPlayerDialogue(entity, data.voiceOverS);
            data.isOpen = true;
            data.opened = true;
        }
    }

    private static void onExit(ref localInstanceData data, IntPtr entity)
    {
        // opened is left set, so re-entering never replays the dialogue.
        data.isOpen = false;
    }
}
