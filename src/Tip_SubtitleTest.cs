/*
 * Shows a three-page subtitle tip the first time a player entity enters and hides it when a player
 * exits. Handlers take the instance's localInstanceData by ref, so its opened flag persists and
 * blocks replays, while isOpen tracks whether the tip is shown.
 */
using System;
using System.Runtime.InteropServices;

class Tip_SubtitleTest
{
    public struct localInstanceData
    {
        public float startTime;
        public bool isOpen;
        public bool opened;
    }

	[DllImport("__Internal", EntryPoint = "sIsPlayer")]
	static extern IntPtr sIsPlayer(IntPtr player);
	[DllImport("__Internal", EntryPoint = "sInteruptable")]
	static extern bool sInteruptable(IntPtr player);
	[DllImport("__Internal", EntryPoint = "sClearTips")]
	static extern void sClearTips();
	[DllImport("__Internal", EntryPoint = "sAddTipPage")]
	static extern void sAddTipPage(string imgPath, string text, float time);
	[DllImport("__Internal", EntryPoint = "sDisplayTip")]
	static extern void sDisplayTip(bool freeze);
	[DllImport("__Internal", EntryPoint = "sHideTip")]
	static extern void sHideTip();
	[DllImport("__Internal", EntryPoint = "sAlignTipBottom")]
	static extern void sAlignTipBottom();
	[DllImport("__Internal", EntryPoint = "sSetTipLooping")]
	static extern void sSetTipLooping(bool flag);

    /// <summary>
    /// Reports the unmanaged size of the per-instance struct, measured with Marshal.SizeOf.
    /// </summary>
    static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        data.startTime = -1f;
        data.isOpen = false;
        data.opened = false;
    }

    /// <summary>
    /// Rebuilds the tip from empty: clear, bottom-align, disable looping, queue three timed pages,
    /// then display, passing pause as the freeze flag.
    /// </summary>
    private static void showTips(bool pause)
    {
        sClearTips();
        sAlignTipBottom();
        sSetTipLooping(false);
        sAddTipPage(String.Empty, "First Line of dialog", 1f);
        sAddTipPage(String.Empty, "Second Line of dialog", 2.5f);
        sAddTipPage(String.Empty, "Third Line of dialog", 2.5f);
        sDisplayTip(pause);
    }

    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        IntPtr player = sIsPlayer(entity);
        // A zero pointer from sIsPlayer means not a player; opened stays true afterward, so
        // re-entry shows nothing.
        if (!data.opened && player.ToInt64() != 0)
        {
            showTips(false);
            data.isOpen = true;
            data.opened = true;
        }
    }

    static void onStay(ref localInstanceData data, IntPtr entity) { }

    static void onExit(ref localInstanceData data, IntPtr entity)
    {
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            sHideTip();
        }
        // isOpen is cleared on any exit, player or not.
        data.isOpen = false;
    }
}
