/*
 * Shows a tip when the enter callback runs, and, while a player entity stays and the key hashed
 * from "usePressed" exists, opens the info screen once and hides the tip. Per-instance state lives
 * in localInstanceData, passed by ref to each callback; init must run before onStay, or
 * usePressedKey stays 0.
 */
using System;
using System.Runtime.InteropServices;

class GotoComputer
{
    /// <summary>
    /// Sequential layout fixes the field order, so getDataSize reports a stable size for this
    /// block.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct localInstanceData
    {
        /// <summary>
        /// Set on the first activation in onStay; it blocks repeat calls to sGotoInfoScreen until a
        /// player's onExit clears it.
        /// </summary>
        public bool triggered;
        public uint usePressedKey;
    }

    [DllImport("__Internal", EntryPoint = "sIsPlayer")]
    private static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal", EntryPoint = "sGotoInfoScreen")]
    private static extern void sGotoInfoScreen();

    [DllImport("__Internal", EntryPoint = "sKeyPressed")]
    private static extern bool sKeyPressed(byte key);

    [DllImport("__Internal", EntryPoint = "sClearTips")]
    private static extern void sClearTips();
    [DllImport("__Internal", EntryPoint = "sAddTipPage")]
    private static extern void sAddTipPage(string imgPath, string text, float time);
    [DllImport("__Internal", EntryPoint = "sDisplayTip")]
    private static extern void sDisplayTip(bool freeze);
    [DllImport("__Internal", EntryPoint = "sHideTip")]
    private static extern void sHideTip();
    [DllImport("__Internal", EntryPoint = "sClearTipBuffer")]
    private static extern void sClearTipBuffer();
    [DllImport("__Internal", EntryPoint = "sTipBufferAddKeyNameFromInputType")]
    private static extern void sTipBufferAddKeyNameFromInputType(uint inputType);
    [DllImport("__Internal", EntryPoint = "sTipBufferAddLocaleText")]
    private static extern void sTipBufferAddLocaleText(uint index); // the index of the string in the locale asset
    [DllImport("__Internal", EntryPoint = "sAddTipPageFromBuffer")]
    private static extern void sAddTipPageFromBuffer(float time);

    [DllImport("__Internal", EntryPoint = "sInputReleased")]
    private static extern bool sInputReleased(uint inputType);

    [DllImport("__Internal", EntryPoint = "sHashString")]
    private static extern uint sHashString(string str);

    [DllImport("__Internal", EntryPoint = "sGameKeyExists")]
    private static extern bool sGameKeyExists(uint textKey);

    /// <summary>
    /// Uses marshalled sizes, where bool counts as 4 bytes, so this returns 8, not 5.
    /// </summary>
    private static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    private static void init(ref localInstanceData data)
    {
        data.triggered = false;
        data.usePressedKey = sHashString("usePressed");
    }

    /// <summary>
    /// Clearing tips and buffer first keeps pages from earlier calls from piling up; the page is
    /// two locale strings around a key name, with time 2.
    /// </summary>
    private static void showTips(bool pause)
    {
        sClearTips();
        sClearTipBuffer();
        sTipBufferAddLocaleText(44);
        sTipBufferAddKeyNameFromInputType(4096);
        sTipBufferAddLocaleText(45);
        sAddTipPageFromBuffer(2);
        sDisplayTip(pause);
    }

    /// <summary>
    /// Runs for any entity, with no player check, and never freezes.
    /// </summary>
    private static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        showTips(false);
    }


    private static void onStay(ref localInstanceData data, IntPtr entity)
    {
        // Checking triggered first skips every native call once latched.
        if (!data.triggered && sIsPlayer(entity) != IntPtr.Zero && sGameKeyExists(data.usePressedKey))
        {
            data.triggered = true;
            sGotoInfoScreen();
            sHideTip();
        }
    }

    private static void onExit(ref localInstanceData data, IntPtr entity)
    {
        // Exits by non-players leave the tip and the latch unchanged.
        if (sIsPlayer(entity) != IntPtr.Zero)
        {
            sHideTip();
            data.triggered = false;
        }
    }

}
