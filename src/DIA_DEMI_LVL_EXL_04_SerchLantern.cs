/*
 * Plays a one-time "find the next lantern" subtitle and voice-over when a player enters this
 * trigger, unless the room was already visited. init reads the room-visited flag and creates the
 * sound instance into per-instance data, so it must run before onEnter. A static counter shared by
 * all instances gates the event to the second qualifying entry. onExit only clears isOpen.
 */
using System;
using System.Runtime.InteropServices;
internal class DIA_DEMI_LVL_EXL_04_SerchLantern {
    public struct localInstanceData {
        public bool isOpen;
        public bool opened;
        public bool beenInRoom;
        public IntPtr voiceOverS;
    }

    public struct Vec3 {
        public float x, y, z;
    }

    /// <summary>
    /// Static, so every instance shares it and nothing resets it; qualifying entries are counted
    /// across all instances together.
    /// </summary>
    static int counter = 0;

    [DllImport("__Internal")]
    extern static IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal")]
    extern static bool sInteruptable(IntPtr player);

    [DllImport("__Internal")]
    extern static void sClearSubtitles();

    [DllImport("__Internal")]
    extern static void sAddSubtitlePage(string text, float time);

    [DllImport("__Internal")]
    extern static void sDisplaySubtitle();

    [DllImport("__Internal")]
    extern static void sHideSubtitle();

    [DllImport("__Internal")]
    extern static uint sHashString(string str);

    [DllImport("__Internal")]
    extern static bool sGameKeyExists(uint textKey);

    [DllImport("__Internal")]
    extern static IntPtr sSoundManagerGenerateSoundInstance(string path);

    [DllImport("__Internal")]
    extern static void sSoundInstancePlay(IntPtr instanceId, [In][MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In][MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    [DllImport("__Internal")]
    extern static void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);

    static int getDataSize() {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data) {
        data.isOpen = false;
        data.opened = false;
        // Read only once, so a key added later does not block this instance.
        data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
        data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_04_SerchLantern.cws");
    }

    static void showSubtitles() {
            sClearSubtitles();
            sAddSubtitlePage("I should be looking for the next lantern", 6.0f);
            sDisplaySubtitle();
        }

    static void onEnter(ref localInstanceData data, IntPtr entity) {
        IntPtr player = sIsPlayer(entity);

        // A zero pointer from sIsPlayer counts as a non-player, so those entries neither fire nor
        // advance the counter.
        if (!data.beenInRoom && !data.opened && player.ToInt64() != 0)
        {

                counter++;
                // Example: the first qualifying entry sets counter to 1 and does nothing; the
                // second sets it to 2 and plays the line.
                if (counter >= 2)
                {
                    showSubtitles();
                    sPlayerPlayerDialogue(entity, data.voiceOverS);
                    data.isOpen = true;
                    // opened is never cleared, so this instance plays the dialogue at most once;
                    // isOpen drops back to false in onExit.
                    data.opened = true;
                }
        }
    }

    static void onStay(ref localInstanceData data, IntPtr entity) {
    }

    static void onExit(ref localInstanceData data, IntPtr entity) {
        data.isOpen = false;
    }
}
