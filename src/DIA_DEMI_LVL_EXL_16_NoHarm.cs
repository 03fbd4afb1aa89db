using System.Runtime.InteropServices;
using System;

class DIA_DEMI_LVL_EXL_16_NoHarm
{

    [DllImport("__Internal")]
    private static extern nint sIsPlayer(nint player);

    [DllImport("__Internal")]
    private static extern bool sInteruptable(nint player);

    // Interacting with subtitles
    [DllImport("__Internal")]
    private static extern void sClearSubtitles();

    [DllImport("__Internal")]
    private static extern void sAddSubtitlePage(string text, float time);

    [DllImport("__Internal")]
    private static extern void sDisplaySubtitle();

    [DllImport("__Internal")]
    private static extern void sHideSubtitle();

    // Interacting with the game state
    [DllImport("__Internal")]
    private static extern uint sHashString(string str);

    [DllImport("__Internal")]
    private static extern bool sGameKeyExists(uint textKey);

    [DllImport("__Internal")]
    private static extern nint sSoundManagerGenerateSoundInstance(string path);

    /// <summary>
    /// Both vectors are passed to native code as pointers to the struct rather than by value.
    /// </summary>
    [DllImport("__Internal")]
    private static extern void sSoundInstancePlay(nint instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    private static extern void sPlayerPlayerDialogue(nint entity, nint instanceId);

    // Can call the locale subtitle builder methods...
    [DllImport("__Internal")]
    private static extern void sClearSubtitleBuffer();

    [DllImport("__Internal")]
    private static extern void sSubtitleBufferAddLocaleText(uint index);

    [DllImport("__Internal")]
    private static extern void sAddSubtitlePageFromBuffer(float time);

    /// <summary>
    /// Per-instance state: getDataSize reports its marshaled size, init fills it, and the event
    /// handlers take it by ref so their changes persist between calls.
    /// </summary>
    public struct localInstanceData
    {
        public bool isOpen;
        /// <summary>
        /// Unlike isOpen, this is never reset, so the dialogue fires at most once per instance.
        /// </summary>
        public bool opened;
        /// <summary>
        /// Read only once in init, so a "BeenInRoom" key added later does not affect this instance.
        /// </summary>
        public bool beenInRoom;
        public nint voiceOverS;
    }


    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    };

    private static int counter = 0;
    /// <summary>
    /// Hashed once when the class is first used; if this game key exists, onEnter plays nothing.
    /// </summary>
    private static uint key = sHashString("NotCreative");

    public DIA_DEMI_LVL_EXL_16_NoHarm()
    {

    }

    // Methods for the uninterestesd
    private static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    private static void init(ref localInstanceData data)
    {
        data.isOpen = false;
        data.opened = false;
        data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
        data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_16.cws");
    }

    private static void showSubtitles()
    {
        sClearSubtitles();
        // Both the shown subtitles and the buffer are cleared first, so the page holds only this
        // locale text, shown for 4.2 seconds.
        sClearSubtitleBuffer();
        sSubtitleBufferAddLocaleText(75);
        sAddSubtitlePageFromBuffer(4.2f);
        sDisplaySubtitle();
    }

    private static void onEnter(ref localInstanceData data, nint entity)
    {
        bool keyMissing = !sGameKeyExists(key);
        IntPtr isPlayer = sIsPlayer(entity);
        // Every condition must hold: for example, a player entering a fresh instance with neither
        // key set triggers it, but a second entry fails because opened is already true.
        if (keyMissing && !data.beenInRoom && !data.opened && isPlayer.ToInt64() != 0)
        {
            showSubtitles();
            sPlayerPlayerDialogue(entity, data.voiceOverS);
            data.isOpen = true;
            data.opened = true;
        }
    }

    private static void onStay(ref localInstanceData data, nint entity)
    {
    }

    private static void onExit(ref localInstanceData data, nint entity)
    {
        // Only isOpen is cleared; opened stays true, so leaving and re-entering does not replay
        // the dialogue.
        data.isOpen = false;
    }

}
