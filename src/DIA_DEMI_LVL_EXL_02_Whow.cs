/*
 * Plays a voiced dialogue once, when a player entity first enters a trigger area. init fills a
 * localInstanceData record with flags and a sound instance, onEnter reads that record to decide
 * whether to start the dialogue, and onExit clears only isOpen. Because opened is never reset, the
 * dialogue plays at most once per record, and a stored BeenInRoom game key stops it from playing
 * at all.
 */
using System;
using System.Runtime.InteropServices;

class DIA_DEMI_LVL_EXL_02_Whow
{
    public struct localInstanceData
    {
        public bool isOpen;
        public bool opened;
        public bool beenInRoom;
        public IntPtr voiceOverS;
    };

    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    };

    private static int counter;

    /// <summary>
    /// Marshal.SizeOf counts each bool as four bytes and voiceOverS as pointer-sized, so the result
    /// differs between 32-bit and 64-bit processes.
    /// </summary>
    private static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    [DllImport("__Internal")]
    private static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal")]
    private static extern bool sInteruptable(IntPtr player);

    [DllImport("__Internal")]
    private static extern void sClearSubtitles();

    [DllImport("__Internal")]
    private static extern void sAddSubtitlePage(string text, float time);

    [DllImport("__Internal")]
    private static extern void sDisplaySubtitle();

    [DllImport("__Internal")]
    private static extern void sHideSubtitle();

    [DllImport("__Internal")]
    private static extern UInt32 sHashString(string str);

    [DllImport("__Internal")]
    private static extern bool sGameKeyExists(UInt32 textKey);

    [DllImport("__Internal")]
    private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);

    [DllImport("__Internal")]
    private static extern void sSoundInstancePlay(IntPtr instanceId, [MarshalAs(UnmanagedType.LPStruct)][In] Vec3 pos, [MarshalAs(UnmanagedType.LPStruct)][In] Vec3 forward);

    [DllImport("__Internal")]
    private static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);

    [DllImport("__Internal")]
    private static extern void sClearSubtitleBuffer();

    [DllImport("__Internal")]
    private static extern void sSubtitleBufferAddLocaleText(UInt32 index);

    [DllImport("__Internal")]
    private static extern void sAddSubtitlePageFromBuffer(float time);


    private static void init(ref localInstanceData data)
    {
        data.isOpen = false;
        data.opened = false;
        // beenInRoom is read only once, here, so a game key added later does not change it for
        // this record.
        data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));

        // The sound instance is created in advance so that onEnter only has to pass its handle to
        // sPlayerPlayerDialogue.
        data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_02.cws");

    }

    private static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        // The condition below treats a zero pointer from sIsPlayer as meaning the entity is not a
        // player.
        IntPtr player = sIsPlayer(entity);
        if (!data.beenInRoom && !data.opened && player.ToInt64() != 0)
        {
            // The subtitles are cleared and given a single empty page lasting 0.1 seconds before
            // display starts.
            sClearSubtitles();
            sAddSubtitlePage("", 0.1f);
            sDisplaySubtitle();
            sPlayerPlayerDialogue(entity, data.voiceOverS);
            data.isOpen = true;
            data.opened = true;
        }
    }
    private static void onStay(ref localInstanceData data, IntPtr entity)
    {
        return;
    }
    private static void onExit(ref localInstanceData data, IntPtr entity)
    {
        // opened stays true here, so entering again does not replay the dialogue.
        data.isOpen = false;
    }
}
