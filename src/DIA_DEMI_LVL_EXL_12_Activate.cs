/*
 * Acts as a trigger that registers a scene key the first time a player enters it. Each instance
 * keeps its own localInstanceData: getDataSize reports the struct's size and init clears its flag.
 * onEnter asks sIsPlayer about the entering entity. On the first player entry it sets the flag and
 * calls sAddSceneKey with a hash of "OhDamnTrig" that is computed once for the whole class.
 */
using System.Runtime.InteropServices;

internal class DIA_DEMI_LVL_EXL_12_Activate
{

    #region HOT_RELOAD

    public struct localInstanceData
    {
        public bool registred;
    }

    #endregion

    #region INIT

    static int getDataSize()
    {
        // Uses the marshalled size, so the result follows any fields later added to the struct.
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        // Starting unregistered lets the first player entry perform the registration.
        data.registred = false;
    }

    #endregion

    [DllImport("__Internal")] private static extern System.IntPtr sIsPlayer(System.IntPtr player);
    [DllImport("__Internal")] private static extern bool sInteruptable(System.IntPtr player);
    /*
 Subtitles
 */
    [DllImport("__Internal")] private static extern void sClearSubtitles();
    [DllImport("__Internal")] private static extern void sAddSubtitlePage(string text, float time);
    [DllImport("__Internal")] private static extern void sDisplaySubtitle();
    [DllImport("__Internal")] private static extern void sHideSubtitle();
    [DllImport("__Internal")] private static extern uint sHashString(string str);
    [DllImport("__Internal")] private static extern bool sGameKeyExists(uint textKey);
    [DllImport("__Internal")] private static extern void sAddSceneKey(uint textKey, string keyName);
    /*
 Sound
 */
    [DllImport("__Internal")] private static extern System.IntPtr sSoundManagerGenerateSoundInstance(string path);
    [DllImport("__Internal")] private static extern void sSoundInstancePlay(System.IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);
    [DllImport("__Internal")] private static extern void sPlayerPlayerDialogue(System.IntPtr entity, System.IntPtr instanceId);
    /*
 Dialog windows
 */
    [DllImport("__Internal")] private static extern void sClearSubtitleBuffer();
    [DllImport("__Internal")] private static extern void sSubtitleBufferAddLocaleText(uint index);
    [DllImport("__Internal")] private static extern void sAddSubtitlePageFromBuffer(float time);

    /// <summary>
    /// Passed by pointer to sSoundInstancePlay as the position and forward vectors.
    /// </summary>
    public struct Vec3
    {

        public float x;
        public float y;
        public float z;
    }

    static int counter = 0;
    /// <summary>
    /// Runs once when the class is initialized; the same hash is paired with its name in
    /// sAddSceneKey.
    /// </summary>
    static uint key = sHashString("OhDamnTrig");

    #region UPDATE

    static void onEnter(ref localInstanceData data, System.IntPtr entity)
    {
        // A zero pointer means the entity is not a player; any nonzero value counts as one.
        System.IntPtr player = sIsPlayer(entity);
        // The flag limits registration to once per instance, even when players leave and re-enter.
        if (!data.registred && player.ToInt64() != 0)
        {
            data.registred = true;
            sAddSceneKey(key, "OhDamnTrig");
        }
    }


    static void onStay(ref localInstanceData data, System.IntPtr entity)
    {
        
    }
    
    static void onExit(ref localInstanceData data, System.IntPtr entity)
    {
        
    }

    #endregion
}
