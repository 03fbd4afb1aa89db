using System;
using System.Runtime.InteropServices;
using System.Text;

class Tip_Dash
{
    [StructLayout(LayoutKind.Sequential)]
    public struct localInstanceData
    {
        public float startTime;
        public bool isOpen;
        public bool opened;
    }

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

    [DllImport("__Internal")]
    static extern void sGetKeyNameFromInputType(StringBuilder buffer, uint inputType);

    [DllImport("__Internal")]
    static extern void sClearTipBuffer();

    [DllImport("__Internal")]
    static extern void sTipBufferAddKeyNameFromInputType(uint inputType);

    [DllImport("__Internal")]
    static extern void sTipBufferAddLocaleText(uint index);

    [DllImport("__Internal")]
    static extern void sAddTipPageFromBuffer(float time);

    static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        data.startTime = -1;
        data.isOpen = false;
        data.opened = false;
    }

    /// <summary>
    /// Builds two tip pages and then displays them, passing pause through as the freeze flag. Each
    /// page is assembled in the tip buffer from a locale text, the key name for input type 64 and a
    /// second locale text, and is added with a time of 2.5. The first page uses locale indices 0
    /// and 1, the second uses 2 and 3.
    /// </summary>
    static void showTips(bool pause)
    {
        sClearTips();
        sClearTipBuffer();
        sTipBufferAddLocaleText(0);
        sTipBufferAddKeyNameFromInputType(64);
        sTipBufferAddLocaleText(1);
        sAddTipPageFromBuffer(2.5f);

        // The buffer is cleared again before the second page is assembled.
        sClearTipBuffer();
        sTipBufferAddLocaleText(2);
        sTipBufferAddKeyNameFromInputType(64);
        sTipBufferAddLocaleText(3);
        sAddTipPageFromBuffer(2.5f);
        sDisplayTip(pause);
    }

    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        // Only player entities trigger the tips.
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            // The opened flag is false only until the first player entry after init. So the first
            // entry passes true to showTips, and later entries pass false.
            showTips(!data.opened);
            data.isOpen = true;
            data.opened = true;
        }
    }

    /// <summary>
    /// Staying inside does nothing.
    /// </summary>
    static void onStay(ref localInstanceData data, IntPtr entity)
    {

    }

    static void onExit(ref localInstanceData data, IntPtr entity)
    {
        // The tip is hidden only when a player leaves, but isOpen is cleared on any exit.
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            sHideTip();
        }
        data.isOpen = false;
    }
}
