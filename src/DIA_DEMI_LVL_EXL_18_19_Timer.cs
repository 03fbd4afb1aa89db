/*
 * Records the game time at which a player first enters this trigger, storing it as a float
 * variable under a hashed key that other code can read. Each trigger instance keeps its own
 * localInstanceData, which init resets. onEnter latches the opened flag so the time is written
 * only once. onExit clears isOpen but leaves opened set, so later entries do not overwrite the
 * stored time.
 */
using System;
using System.Runtime.InteropServices;

/// <summary>
/// Dialogue Trigger DIA_DEMI_LVL_EXL_18_19_Timer
/// </summary>
class DIA_DEMI_LVL_EXL_18_19_Timer
{
    /// <summary>
    /// These natives are resolved from the host process itself rather than from a separate library.
    /// </summary>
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
    private static extern uint sHashString(string str);
    [DllImport("__Internal")]
    private static extern bool sGameKeyExists(uint textKey);
    [DllImport("__Internal")]
    private static extern float sGetFloatVariable(uint keyHash, float defaultVal);
    [DllImport("__Internal")]
    private static extern void sRegisterFloatVariable(uint keyHash, float newVal);
    [DllImport("__Internal")]
    private static extern float sGetGameTime();
    [DllImport("__Internal")]
    private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);
    [DllImport("__Internal")]
    private static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);
    [DllImport("__Internal")]
    private static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);
    [DllImport("__Internal")]
    private static extern void sClearSubtitleBuffer();
    [DllImport("__Internal")]
    private static extern void sSubtitleBufferAddLocaleText(uint index);
    [DllImport("__Internal")]
    private static extern void sAddSubtitlePageFromBuffer(float time);

    /// <summary>
    /// isOpen means a player is inside after the first recorded entry, and opened stays true once
    /// the time has been stored.
    /// </summary>
    public struct localInstanceData
    {
        public bool isOpen;
        public bool opened;
    };

    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    }

    static int counter = 0;
    /// <summary>
    /// The key is hashed once when the type initializes and reused by every onEnter call.
    /// </summary>
    static uint key = sHashString("ThroughTimer");

    /// <summary>
    /// Marshal.SizeOf marshals each bool as a 4-byte BOOL by default, so this reports 8 bytes, not
    /// 2.
    /// </summary>
    private static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    private static void init(ref localInstanceData data)
    {
        data.isOpen = false;
        data.opened = false;
    }

    private static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        // A nonzero pointer from sIsPlayer counts as a player, so other entities are ignored.
        IntPtr isPlayer = sIsPlayer(entity);

        // For example, a first player entry at game time 12.5 stores 12.5, and re-entering later
        // skips this block because opened is still true.
        if (!data.opened && isPlayer.ToInt64() != 0)
        {
            var currentTime = sGetGameTime();
            sRegisterFloatVariable(key, currentTime);
            data.isOpen = true;
            data.opened = true;
        }
    }

    private static void onStay(ref localInstanceData data, IntPtr entity)
    {

    }

    private static void onExit(ref localInstanceData data, IntPtr entity)
    {
        // opened is left set here, which keeps the first timestamp from being replaced.
        data.isOpen = false;
    }
}
