/*
 * Plays a one-time voice line with a subtitle when a player first enters a trigger, through native
 * host calls. The host sizes a per-instance data block with getDataSize, fills it with init, then
 * passes it by ref to onEnter, onStay and onExit. init must run first, since it creates the sound
 * instance and reads the BeenInRoom game key that onEnter checks.
 */
using System.Runtime.InteropServices;

internal class DIA_DEMI_LVL_EXL_06_HowAmI
{
    [StructLayout(LayoutKind.Sequential)]
    public struct localInstanceData
    {
        public bool isOpen;
        /// <summary>
        /// Latches true after the line plays, so later entries by the same instance do nothing.
        /// </summary>
        public bool opened;
        /// <summary>
        /// Read once in init; when true, onEnter never plays the line for this instance.
        /// </summary>
        public bool beenInRoom;
        public nint voiceOverS;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct Vec3
    {
        public float x,
            y,
            z;
    };

    [DllImport("__Internal")]
    static extern nint sIsPlayer(nint player);

    [DllImport("__Internal")]
    static extern bool sInteruptable(nint player);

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
    static extern nint sSoundManagerGenerateSoundInstance(string path);

    [DllImport("__Internal")]
    static extern void sSoundInstancePlay(
        nint instanceId,
        [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos,
        [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward
    );

    [DllImport("__Internal")]
    static extern void sPlayerPlayerDialogue(nint entity, nint instanceId);

    static int getDataSize()
    {
        // Sequential layout makes this size match the block the host allocates for the struct.
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        data.isOpen = false;
        data.opened = false;
        data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
        data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_06_HowAmI.cws");
    }

    static void showSubtitles()
    {
        sClearSubtitles();
        sAddSubtitlePage("How am I supposed to make sense of this?", 5.0f);
        sDisplaySubtitle();
    }

    static void onEnter(ref localInstanceData data, nint entity)
    {
        nint isPlayer = sIsPlayer(entity);

        // All three must hold: the room was not visited before, the line has not played, and
        // sIsPlayer returned nonzero.
        if (!data.beenInRoom && !data.opened && isPlayer != 0)
        {
            showSubtitles();
            sPlayerPlayerDialogue(entity, data.voiceOverS);
            data.isOpen = true;
            data.opened = true;
        }
    }

    static void onStay(ref localInstanceData data, nint entity) { }

    static void onExit(ref localInstanceData data, nint entity)
    {
        // Any entity leaving clears this, not only the player who triggered the line.
        data.isOpen = false;
    }
}
