/*
 * Shows a tutorial tip when the player enters a trigger and hides it when they leave. Each
 * instance keeps its state in a localInstanceData struct that is passed by ref; init resets it,
 * and getDataSize gives its marshalled size. On entry, showTips builds one page, adds a second
 * page only when a gamepad is in use, then displays the tip.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

#pragma warning disable CA1401

/// <summary>Wallrun jump hold lonely tutorial trigger.</summary>
internal class Tip_WallrunJumpHoldLonely {

    [DllImport("__Internal")]
    private static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal")]
    private static extern bool sInteruptable(IntPtr player);

    [DllImport("__Internal")]
    private static extern void sClearTips();

    [DllImport("__Internal")]
    private static extern void sAddTipPage(string imgPath, string text, float time);

    [DllImport("__Internal")]
    private static extern void sDisplayTip(bool freeze);

    [DllImport("__Internal")]
    private static extern void sHideTip();

    [DllImport("__Internal")]
    private static extern void sGetKeyNameFromInputType(StringBuilder buffer, uint inputType);

    [DllImport("__Internal")]
    private static extern void sClearTipBuffer();

    [DllImport("__Internal")]
    private static extern void sTipBufferAddKeyNameFromInputType(uint inputType);

    [DllImport("__Internal")]
    private static extern void sTipBufferAddLocaleText(uint index);

    [DllImport("__Internal")]
    private static extern void sAddTipPageFromBuffer(float time);

    [DllImport("__Internal")]
    private static extern bool sGamepadInUse();

    /// <summary>
    /// init sets startTime to -1, and nothing shown here reads it. opened stays true after the
    /// first entry.
    /// </summary>
    public struct localInstanceData {
        public float startTime;
        public bool isOpen;
        public bool opened;
    }

    private static int getDataSize() {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    private static void init(ref localInstanceData data) {
        data.startTime = -1.0f;
        data.isOpen = false;
        data.opened = false;
    }

    /// <summary>
    /// Clearing the tips first discards pages from any earlier display. Each page is assembled in
    /// the native buffer and committed with a 2.5 display time.
    /// </summary>
    private static void showTips(bool pause) {
        sClearTips();

        sClearTipBuffer();
        sTipBufferAddLocaleText(34);
        sTipBufferAddKeyNameFromInputType(16u);
        sTipBufferAddLocaleText(35);
        sAddTipPageFromBuffer(2.5f);

        if (sGamepadInUse()) {
            sClearTipBuffer();
            sTipBufferAddLocaleText(275);
            sTipBufferAddKeyNameFromInputType(16384u);
            sTipBufferAddLocaleText(276);
            sAddTipPageFromBuffer(2.5f);
        }

        sDisplayTip(pause);
    }

    private static void onEnter(ref localInstanceData data, IntPtr entity) {
        if (sIsPlayer(entity).ToInt64() != 0) {
            // Passing !opened means the first entry freezes and later entries don't.
            showTips(!data.opened);
            data.isOpen = true;
            data.opened = true;
        }
    }

    private static void onStay(ref localInstanceData data, IntPtr entity) {}

    private static void onExit(ref localInstanceData data, IntPtr entity) {
        if (sIsPlayer(entity).ToInt64() != 0) {
            sHideTip();
        }
        // isOpen is cleared even when the exiting entity isn't the player.
        data.isOpen = false;
    }

}
