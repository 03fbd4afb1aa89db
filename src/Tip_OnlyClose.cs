/*
 * Hides the tip display when a player entity leaves, through functions imported from the host
 * process. The enter and stay hooks take no action and localInstanceData holds no fields, so
 * onExit is the only hook with an effect.
 */
using System;
using System.Runtime.InteropServices;


partial class Tip_OnlyClose
{
    [DllImport("__Internal")]
    static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal")]
    static extern bool sInteruptable(IntPtr player);

    [DllImport("__Internal")]
    static extern void sClearTips();

    [DllImport("__Internal")]
    static extern void sAddTipPage(string imgPath, string text, float time);

    [DllImport("__Internal")]
    static extern void sDisplayTip(bool freeze);

    [DllImport("__Internal")]
    static extern void sHideTip();

    public struct localInstanceData { }

    /// <summary>
    /// Size comes from the struct's marshalled layout, so it follows any fields added to
    /// localInstanceData.
    /// </summary>
    static int getDataSize() { return Marshal.SizeOf(typeof(localInstanceData)); }

    static void init(ref localInstanceData data)
    {

    }

    static void showTips(bool pause)
    {

    }

    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
    }

    static void onStay(ref localInstanceData data, IntPtr entity)
    {
    }
        

    static void onExit(ref localInstanceData data, IntPtr entity)
    {
        // A nonzero handle from sIsPlayer marks the entity as a player; ToInt64 gives the same
        // test on 32- and 64-bit processes.
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            sHideTip();
        }
    }
}
