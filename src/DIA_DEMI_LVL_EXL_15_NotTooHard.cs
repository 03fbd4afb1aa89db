using System;
using System.Runtime.InteropServices;

class DIA_DEMI_LVL_EXL_15_NotTooHard
{
    // This is the ChimeraTransient Engine's API

    // Chimera engine API that gets us a player object that we can store
    // We do this when we expect the effect to only run for the player
    [DllImport("__Internal")]
    private static extern IntPtr sIsPlayer(IntPtr player);

    // Check to see if the player is interuptable
    [DllImport("__Internal")]
    private static extern bool sInteruptable(IntPtr player);

    // Subtitle I/O calls
    [DllImport("__Internal")]
    private static extern void sClearSubtitles();

    [DllImport("__Internal")]
    private static extern void sAddSubtitlePage(string text, float time);

    [DllImport("__Internal")]
    private static extern void sDisplaySubtitle();

    [DllImport("__Internal")]
    private static extern void sHideSubtitle();

    // Game Key Call
    [DllImport("__Internal")]
    private static extern UInt32 sHashString(string str);

    [DllImport("__Internal")]
    private static extern bool sGameKeyExists(UInt32 textKey);

    [DllImport("__Internal")]
    private static extern void sAddSceneKey(UInt32 textKey, string keyName);

    [DllImport("__Internal")]
    private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);

    [DllImport("__Internal")]
    private static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    private static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);


    [DllImport("__Internal")]
    private static extern void sClearSubtitleBuffer();
    [DllImport("__Internal")]
    private static extern void sSubtitleBufferAddLocaleText(UInt32 index);
    [DllImport("__Internal")]
    private static extern void sAddSubtitlePageFromBuffer(float time);

    private static int counter = 0;
    /// <summary>
    /// Hashed once when the class is first used, and reused on every enter.
    /// </summary>
    private static uint key = sHashString("SkepicalyHard");
    private static uint key2 = sHashString("beenOnOtherSide");

    public struct Vec3
    {
        public float x, y, z;
    }

    public struct localInstanceData
    {
        public bool isOpen, opened, beenInRoom;
        public IntPtr voiceOverS;
    }


    /// <summary>
    /// Chimera allocates this many bytes per trigger instance for localInstanceData.
    /// </summary>
    static int getDataSize()
    {
        // we need the overall size of the localInstanceData struct so that we can allocate
        // enough space to the data block in Chimera
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        data.isOpen = false;
        data.opened = false;
        // BeenInRoom is read once at init, so a key added later is not seen by this instance.
        data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
        data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_15.cws");
    }

    static void showSubtitles()
    {
        sClearSubtitles();
        sClearSubtitleBuffer();
        // Locale text index 87 is shown as a single page for 3.2 seconds; the old pages and buffer
        // are cleared first so no earlier text remains.
        sSubtitleBufferAddLocaleText(87);
        sAddSubtitlePageFromBuffer(3.2f);
        sDisplaySubtitle();
    }


    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        // We're going to filter for player enter only. The trigger is setup to also trigger for enemies etc.


        bool keyExists = sGameKeyExists(key);



        IntPtr player = sIsPlayer(entity);
        // Player-only entry on the first pass: the story key must exist, the room must not have
        // been visited, and this trigger must not have opened before. A zero pointer from
        // sIsPlayer means the entity is not the player.
        if ((keyExists)&&(!data.beenInRoom)&&(!data.opened) && player.ToInt64() != 0)
        {
            showSubtitles();
            sPlayerPlayerDialogue(entity, data.voiceOverS);
            data.isOpen = true;
            // opened stays true for the rest of this instance's life; only isOpen is reset on
            // exit, so the voice line never replays.
            data.opened = true;

            return;
        }

        // Fallback for the player's first entry when the voice line's conditions fail. It records
        // the scene key once, because opened stops both branches on later entries.
        if(!data.opened && player.ToInt64() != 0)
        {
            data.isOpen = true;
            data.opened = true;

            sAddSceneKey(key2, "beenOnOtherSide");

            return;
        }
    }

    static void onStay(ref localInstanceData data, IntPtr entity)
    {
    }

    static void onExit(ref localInstanceData data, IntPtr entity)
    {
        data.isOpen = false;
    }

}
