/*
 * Plays a voice line with a subtitle once, when the player first enters a trigger area, unless the
 * "BeenInRoom" game key already exists. Per-instance state lives in localInstanceData, whose
 * marshalled size getDataSize reports. init fills that state, and onEnter, onStay and onExit take
 * it by ref so their flag changes reach the caller's copy. The sound instance is created once in
 * init and reused by onEnter.
 */
using System;
using System.Runtime.InteropServices;

class DIA_DEMI_LVL_EXL_06_MakeSense
{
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
    static extern IntPtr sSoundManagerGenerateSoundInstance(string path);

    [DllImport("__Internal")]
    static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);

    [DllImport("__Internal")]
    static extern void sClearSubtitleBuffer();

    [DllImport("__Internal")]
    static extern void sSubtitleBufferAddLocaleText(UInt32 index);
    
    [DllImport("__Internal")]
    static extern void sAddSubtitlePageFromBuffer(float time);

    /// <summary>
    /// getDataSize measures this layout with Marshal.SizeOf, so adding or reordering fields changes
    /// the reported size.
    /// </summary>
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
    }

    static int counter = 0;
    static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        data.isOpen = false;
        data.opened = false;
        // Checked only once, at init; if the key is created later, this instance can still play.
        data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
        data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_06.cws");
    }

    static void showSubtitles()
    {
        // Both the subtitle list and the buffer are cleared first, so the new page is the only one
        // displayed.
        sClearSubtitles();
        sClearSubtitleBuffer();
        sSubtitleBufferAddLocaleText(62);
        sAddSubtitlePageFromBuffer(4.2f);
        sDisplaySubtitle();
    }

    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        IntPtr player = sIsPlayer(entity);
        // A zero pointer from sIsPlayer means the entity is not the player. opened stays true
        // after the first play, so later entries never replay.
        if (!data.beenInRoom && !data.opened && player.ToInt64() != 0)
        {
            showSubtitles();
            sPlayerPlayerDialogue(entity, data.voiceOverS);
            data.isOpen = true;
            data.opened = true;
        }
    }
    
    static void onStay(ref localInstanceData data, IntPtr entity)
    {

    }

    static void onExit(ref localInstanceData data, IntPtr entity)
    {
        // Only isOpen is reset here; opened stays set.
        data.isOpen = false;
    }
};
