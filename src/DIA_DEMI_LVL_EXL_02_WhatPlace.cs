/*
 * Plays one of two voice-over lines with matching subtitles when the player enters a trigger,
 * through native engine calls. init sets up each instance's state and creates both sound
 * instances. onEnter then picks a line using a static counter that every instance shares, and
 * onExit only clears isOpen. No line plays if the "BeenInRoom" game key already existed when init
 * ran.
 */
using System;
using System.Runtime.InteropServices;

internal class DIA_DEMI_LVL_EXL_02_WhatPlace {
    [DllImport("__Internal", EntryPoint = "sIsPlayer")]
    private static extern IntPtr sIsPlayer(IntPtr player);
    [DllImport("__Internal", EntryPoint = "sInteruptable")]
    private static extern bool sInteruptable(IntPtr player);
    [DllImport("__Internal", EntryPoint = "sClearSubtitles")]
    private static extern void sClearSubtitles();
    [DllImport("__Internal", EntryPoint = "sAddSubtitlePage")]
    private static extern void sAddSubtitlePage(string text, float time);
    [DllImport("__Internal", EntryPoint = "sDisplaySubtitle")]
    private static extern void sDisplaySubtitle();
    [DllImport("__Internal", EntryPoint = "sHideSubtitle")]
    private static extern void sHideSubtitle();
    [DllImport("__Internal", EntryPoint = "sHashString")]
    private static extern uint sHashString(string str);
    [DllImport("__Internal", EntryPoint = "sGameKeyExists")]
    private static extern bool sGameKeyExists(uint textKey);
    [DllImport("__Internal", EntryPoint = "sSoundManagerGenerateSoundInstance")]
    private static extern IntPtr sSoundManagerGenerateSoundInstance(string path);
    [DllImport("__Internal", EntryPoint = "sSoundInstancePlay")]
    private static extern void sSoundInstancePlay(IntPtr instanceId, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 pos, [In, MarshalAs(UnmanagedType.LPStruct)] Vec3 forward);

    /// <summary>
    /// isOpen is set when a line plays and cleared on any exit; opened stays set, so each instance
    /// plays at most once.
    /// </summary>
    public struct localInstanceData {
        public bool isOpen, opened, beenInRoom;
        public IntPtr voiceOverS, voiceOverS2;
    }
    public struct Vec3 { public float x, y, z; }

    [DllImport("__Internal", EntryPoint = "sPlayerPlayerDialogue")]
    private static extern void sPlayerPlayerDialogue(IntPtr entity, IntPtr instanceId);

    /// <summary>
    /// Shared by all instances: 0 selects the first line, 1 the second, and 2 or more plays
    /// nothing.
    /// </summary>
    static int counter = 0;

    /// <summary>
    /// Returns the marshalled size of localInstanceData, not its managed size.
    /// </summary>
    private static int getDataSize() {
        return Marshal.SizeOf(typeof(localInstanceData));
    }
    private static void init(ref localInstanceData data) {
        data.isOpen = false;
        data.opened = false;
        // Read once at init, so a key created later does not silence this instance.
        data.beenInRoom = sGameKeyExists(sHashString("BeenInRoom"));
        data.voiceOverS = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_02_WhatPlace.cws");
        data.voiceOverS2 = sSoundManagerGenerateSoundInstance("DIA_DEMI_LVL_EXL_06_HowAmI.cws");
    }

    static void showSubtitles() {
        sClearSubtitles();
        sAddSubtitlePage("What is this place?", 3.5f);
        sDisplaySubtitle();
    }

    static void showSubtitles2() {
        sClearSubtitles();
        sAddSubtitlePage("How am I supposed to make sense of this?", 5F);
        sDisplaySubtitle();
    }

    private static void onEnter(ref localInstanceData data, IntPtr entity) {
        IntPtr player = sIsPlayer(entity);
        if (!data.beenInRoom) {
            // A zero pointer from sIsPlayer means the entity is not the player.
            if (!data.opened && player.ToInt64() != 0) {
                if (counter <= 0) {
                    counter++;
                    showSubtitles();
                    sPlayerPlayerDialogue(entity, data.voiceOverS);
                    data.isOpen = true;
                    data.opened = true;
                } else if(counter <= 1) {
                    counter++;
                    showSubtitles2();
                    sPlayerPlayerDialogue(entity, data.voiceOverS2);
                    data.isOpen = true;
                    data.opened = true;
                }
            }
        }
    }

    private static void onStay(ref localInstanceData data, IntPtr entity) {
    }

    /// <summary>
    /// opened stays true, so entering again plays nothing.
    /// </summary>
    private static void onExit(ref localInstanceData data, IntPtr entity) {
        data.isOpen = false;
    }
}
