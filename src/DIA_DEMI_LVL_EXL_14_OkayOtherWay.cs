/*
 * Plays a one-time voice-over with a subtitle when the player has stayed inside a trigger for more
 * than 1.2 seconds. The host sizes a per-instance localInstanceData block with getDataSize, fills
 * it through init, then passes it by reference to onEnter, onStay and onExit. onEnter stamps the
 * entry time, and onStay checks scene keys and flags before firing. init must run first because it
 * creates the sound instance that onStay plays.
 */
using System;
using System.Runtime.InteropServices;

class DIA_DEMI_LVL_EXL_14_OkayOtherWay
{

    static int counter = 0;

    /// <summary>
    /// Hashed once when the type initializes, then reused on every qualifying onStay instead of
    /// rehashing.
    /// </summary>
    static uint key = sHashString("SkepicalyHard");
    static uint key2 = sHashString("beenOnOtherSide");

    // Interop
    [DllImport("__Internal")]
    static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal")]
    static extern bool sInteruptable(IntPtr player);

    [DllImport("__Internal")]
    static extern void sClearSubtitles();

    [DllImport("__Internal")]
    static extern void sAddSubtitlePage(string text, float time);

    [DllImport("__Internal")]
    static extern void sDisplaySubtitle();

    [DllImport("__Internal")]
    static extern void sHideSubtitle();

    [DllImport("__Internal")]
    static extern uint sHashString(string str);

    [DllImport("__Internal")]
    static extern bool sGameKeyExists(uint textKey);

    [DllImport("__Internal")]
    static extern void sAddSceneKey(uint textKey, string keyName);

    [DllImport("__Internal")]
    static extern IntPtr sSoundManagerGenerateSoundInstance(string path);

    [DllImport("__Internal")]
    static extern void sSoundInstancePlay(IntPtr instanceId, [In][MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In][MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);

    [DllImport("__Internal")]
    static extern void sClearSubtitleBuffer();

    [DllImport("__Internal")]
    static extern void sSubtitleBufferAddLocaleText(UInt32 index);

    [DllImport("__Internal")]
    static extern void sAddSubtitlePageFromBuffer(float time);

    [DllImport("__Internal")]
    static extern float sGetGameTime();

    // Structures
    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    }

    public struct localInstanceData
    {
        public float time;
        public bool isOpen;
        public bool opened;
        public bool beenInRoom;
        public IntPtr voiceOverS;
    }

    /// <summary>
    /// The host allocates this many bytes per instance, so it must follow any change to the
    /// struct's fields.
    /// </summary>
    static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        data.time = 0;
        data.isOpen = false;
        data.opened = false;
        // Sampled only at init, so a BeenInRoom key added later does not block this trigger.
        data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
        data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_14.cws");
    }

    static void showSubtitles()
    {
        sClearSubtitles();
        sClearSubtitleBuffer();
        sSubtitleBufferAddLocaleText(74);
        // The subtitle page stays up for 7.1 seconds.
        sAddSubtitlePageFromBuffer(7.1f);
        sDisplaySubtitle();
    }

    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        // Re-entering restarts the delay from the new entry time.
        data.time = sGetGameTime();
    }

    static void onStay(ref localInstanceData data, IntPtr entity)
    {
        // If the player entered at 10.0, this passes at 11.3 (difference 1.3) but not at 11.2
        // (difference exactly 1.2).
        if(sGetGameTime() - data.time > 1.2f)
        {
            bool correctGameKey = !sGameKeyExists(key2);
            IntPtr player = sIsPlayer(entity);

            // Nothing here resets opened, so the dialogue fires at most once per instance.
            if(correctGameKey && !data.beenInRoom && !data.opened && player.ToInt64() != 0)
            {
                sAddSceneKey(key, "SkepicalyHard");
                showSubtitles();
                sPlayerPlayerDialogue(entity, data.voiceOverS);
                data.isOpen = true;
                data.opened = true;
            }
        }
    }

    static void onExit(ref localInstanceData data, IntPtr entity)
    {
        // Only isOpen is cleared, and opened stays set, so leaving and re-entering does not replay
        // the dialogue.
        data.isOpen = false;
    }
}
