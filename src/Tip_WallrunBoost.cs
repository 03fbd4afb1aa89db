/*
 * Shows a three-page tip when a player enters a trigger and hides it when a player leaves, with
 * all tip work done by native functions imported from the host. Per-instance state lives in
 * localInstanceData, which init sets up and getDataSize measures. Only the first entry per
 * instance passes freeze as true to the display call.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

internal class Tip_WallrunBoost
{
    [DllImport("__Internal")]
    private static extern nint sIsPlayer(nint player);

    [DllImport("__Internal")]
    private static extern bool sInteruptable(nint player);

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

    private static int getDataSize()
    {
        // This is the marshalled size, not the managed one: each bool marshals as 4 bytes by
        // default, so a float plus two bools gives 12.
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    private static void init(ref localInstanceData data)
    {
        data.startTime = -1f;
        data.isOpen = false;
        // opened must start false so the first onEnter passes freeze true.
        data.opened = false;
    }

    // Clears tips, creates 3 pages of locale text + key name + locale text,
    // 2.5s each, then displays.
    private static void showTips(bool pause)
    {
        sClearTips();

        sClearTipBuffer();
        sTipBufferAddLocaleText(25);
        sTipBufferAddKeyNameFromInputType(0x40);
        sTipBufferAddLocaleText(26);
        sAddTipPageFromBuffer(2.5f);

        sClearTipBuffer();
        sTipBufferAddLocaleText(27);
        sTipBufferAddKeyNameFromInputType(0x40);
        sTipBufferAddLocaleText(28);
        sAddTipPageFromBuffer(2.5f);

        sClearTipBuffer();
        sTipBufferAddLocaleText(29);
        sTipBufferAddKeyNameFromInputType(0x40);
        sTipBufferAddLocaleText(30);
        sAddTipPageFromBuffer(2.5f);

        sDisplayTip(pause);
    }

    public struct localInstanceData
    {
        public float startTime;
        public bool isOpen;
        public bool opened;
    }

    private static void onEnter(ref localInstanceData data, nint entity)
    {
        // A zero result means the entity is not a player, so the tip and the state are left
        // untouched.
        if (sIsPlayer(entity) == 0)
        {
            return;
        }

        // After the first entry, opened stays true, so re-entering shows the tip again without
        // freezing.
        showTips(!data.opened);
        data.isOpen = true;
        data.opened = true;
    }

    private static void onStay(ref localInstanceData data, nint entity)
    {
    }

    private static void onExit(ref localInstanceData data, nint entity)
    {
        if (sIsPlayer(entity) != 0)
        {
            sHideTip();
        }

        // isOpen is cleared for any exiting entity, while the tip is hidden only for a player.
        data.isOpen = false;
    }
}
