/*
 * Plays one of two voice lines with a matching localized subtitle the first time a player enters,
 * unless a "BeenInRoom" game key existed at init. Per-instance state lives in localInstanceData,
 * which init fills with two sound instances that onEnter later hands to the player's dialogue.
 * onEnter picks the line by comparing a stored float variable with the current game time. The
 * opened flag keeps it from playing again, and onExit clears isOpen.
 */
using System.Runtime.InteropServices;

/// <summary>
/// Generated LevelLogic script
/// </summary>
internal class DIA_DEMI_LVL_EXL_18_19_Through
{
    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    }

    //Logic-instance persistent data
    public struct localInstanceData
    {
        public bool isOpen;
        public bool opened;
        public bool beenInRoom;
        public nint voiceOverS;
        public nint voiceOverS2;
    }

    private static int counter = 0;         //Logic instance counter

    //_________________External native functions_________________

    [DllImport("__Internal")] static extern nint sIsPlayer(nint player);
    [DllImport("__Internal")] static extern bool sInteruptable(nint player);
    [DllImport("__Internal")] static extern void sClearSubtitles();
    [DllImport("__Internal")] static extern void sAddSubtitlePage(string text, float time);
    [DllImport("__Internal")] static extern void sDisplaySubtitle();
    [DllImport("__Internal")] static extern void sHideSubtitle();
    [DllImport("__Internal")] static extern uint sHashString(string str);
    [DllImport("__Internal")] static extern bool sGameKeyExists(uint textKey);
    [DllImport("__Internal")] static extern float sGetFloatVariable(uint keyHash, float defaultVal);
    [DllImport("__Internal")] static extern float sGetGameTime();
    [DllImport("__Internal")] static extern nint sSoundManagerGenerateSoundInstance(string path);
    [DllImport("__Internal")] static extern void sSoundInstancePlay(nint instanceId, in Vec3 pos, in Vec3 forward);
    [DllImport("__Internal")] static extern void sPlayerPlayerDialogue(nint entity, nint instanceId);

    // For showing localised subtitles
    [DllImport("__Internal")] static extern void sClearSubtitleBuffer();
    [DllImport("__Internal")] static extern void sSubtitleBufferAddLocaleText(uint index);
    [DllImport("__Internal")] static extern void sAddSubtitlePageFromBuffer(float time);

    /// <summary>
    /// Hashed once when the type initializes and reused on every onEnter lookup.
    /// </summary>
    static uint key = sHashString("ThroughTimer");


    //_________________Logic callback functions_________________

    static int getDataSize()
    {
        // Reports the marshalled byte size of the per-instance struct.
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        data.isOpen = false;
        data.opened = false;
        // Read only here, so a key created after init does not change this instance's behaviour.
        data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));

        data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_18.cws");
        data.voiceOverS2 = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_19.cws");
    }

    /// <summary>
    /// Clears both subtitle stores before building one localized page, so earlier text is not shown
    /// with it. This page lasts 1.7 seconds, against 2.2 seconds in showSubtitles2.
    /// </summary>
    static void showSubtitles()
    {
        sClearSubtitles();
        sClearSubtitleBuffer();
        sSubtitleBufferAddLocaleText(78);
        sAddSubtitlePageFromBuffer(1.7f);
        sDisplaySubtitle();
    }
    static void showSubtitles2()
    {
        sClearSubtitles();
        sClearSubtitleBuffer();
        sSubtitleBufferAddLocaleText(79);
        sAddSubtitlePageFromBuffer(2.2f);
        sDisplaySubtitle();
    }

    static void onEnter(ref localInstanceData data, nint entity)
    {
        nint player = sIsPlayer(entity);
        // Only a player entity counts, and only if nothing has played yet for this instance.
        if(!data.beenInRoom && !data.opened && player != 0)
        {
            float gameTime = sGetGameTime();
            // The default of five seconds ago makes a missing variable fail the 1.1-second test
            // below, so the second line plays.
            float throughTime = sGetFloatVariable(key, gameTime-5.0f);

            // Example: at game time 100, a stored value of 99.5 passes (99.5 >= 98.9) and plays
            // the first line, while 98.0 plays the second.
            if (throughTime >= gameTime-1.1f)
            {
                showSubtitles();
                sPlayerPlayerDialogue(entity, data.voiceOverS);
            }
            else
            {
                showSubtitles2();
                sPlayerPlayerDialogue(entity, data.voiceOverS2);
            }

            data.isOpen = true;
            // opened is never reset, so the dialogue plays at most once per instance.
            data.opened = true;
        }
    }

    static void onStay(ref localInstanceData data, nint entity)
    {

    }

    static void onExit(ref localInstanceData data, nint entity)
    {
        // Runs for any exiting entity, not only the player.
        data.isOpen = false;
    }
}
