/*
 * Shows a single tip page once, when a player stays in this trigger after lives are activated and
 * while the life cap key exists. Functions are imported from the host process. init fills a
 * per-instance struct whose byte size getDataSize reports, and onStay reads and updates that
 * struct on each call. onEnter and onExit do nothing.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

class Tip_LifeInfo
{
    [DllImport("__Internal", EntryPoint = "sIsPlayer")]
    static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal", EntryPoint = "sInteruptable")]
    static extern bool sInteruptable(IntPtr player);

    [DllImport("__Internal", EntryPoint = "sClearSubtitles")]
    static extern void sClearSubtitles();

    [DllImport("__Internal", EntryPoint = "sAddSubtitlePage")]
    static extern void sAddSubtitlePage(string text, float time);

    [DllImport("__Internal", EntryPoint = "sDisplaySubtitle")]
    static extern void sDisplaySubtitle();

    [DllImport("__Internal", EntryPoint = "sDisplaySubtitleLooping")]
    static extern void sDisplaySubtitleLooping();

    [DllImport("__Internal", EntryPoint = "sHideSubtitle")]
    static extern void sHideSubtitle();

    [DllImport("__Internal", EntryPoint = "sHashString")]
    static extern uint sHashString(string str);

    [DllImport("__Internal", EntryPoint = "sGameKeyExists")]
    static extern bool sGameKeyExists(uint textKey);

    [DllImport("__Internal", EntryPoint = "sGetKeyNameFromInputType")]
    static extern void sGetKeyNameFromInputType(StringBuilder buffer, uint inputType);

    [DllImport("__Internal", EntryPoint = "sGetGameTime")]
    static extern float sGetGameTime();

    [DllImport("__Internal", EntryPoint = "sClearTips")]
    static extern void sClearTips();

    [DllImport("__Internal", EntryPoint = "sAddTipPage")]
    static extern void sAddTipPage(string imgPath, string text, float time);

    [DllImport("__Internal", EntryPoint = "sDisplayTipOverrideSettings")]
    static extern void sDisplayTipOverrideSettings(bool freeze);

    [DllImport("__Internal", EntryPoint = "sHideTip")]
    static extern void sHideTip();

    [DllImport("__Internal", EntryPoint = "sDisableTipLooping")]
    static extern void sDisableTipLooping();

    [DllImport("__Internal", EntryPoint = "sClearTipBuffer")]
    static extern void sClearTipBuffer();

    [DllImport("__Internal", EntryPoint = "sTipBufferAddKeyNameFromInputType")]
    static extern void sTipBufferAddKeyNameFromInputType(uint inputType);

    [DllImport("__Internal", EntryPoint = "sTipBufferAddLocaleText")]
    static extern void sTipBufferAddLocaleText(uint index);

    [DllImport("__Internal", EntryPoint = "sAddTipPageFromBuffer")]
    static extern void sAddTipPageFromBuffer(float time);

    /// <summary>
    /// Per-instance state passed by ref to init and to each callback; its layout must match the
    /// size getDataSize returns.
    /// </summary>
    public struct localInstanceData
    {
        public bool livesActivated;
        /// <summary>
        /// Latches to true after the tip is shown and is never reset here, so each instance shows
        /// its tip at most once.
        /// </summary>
        public bool isOpen;
        public UInt32 lifeCapActiveKey;
    }

    static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        // Checked only once, at init, so a LivesActivatedFirst key that appears later does not
        // enable the tip for this instance.
        data.livesActivated = sGameKeyExists(sHashString("LivesActivatedFirst"));
        // Hashed once here so that onStay can test the key on every call without hashing the
        // string again.
        data.lifeCapActiveKey = sHashString("LifeCapActive");
        data.isOpen = false;
    }

    static void showTips(bool pause)
    {
        // Both the tip list and the buffer are cleared first, so the page built below holds only
        // locale text 23, shown for 5 seconds.
        sClearTips();
        sClearTipBuffer();
        sTipBufferAddLocaleText(23);
        sAddTipPageFromBuffer(5.0f);
        sDisplayTipOverrideSettings(true);
        sDisableTipLooping();
    }

    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
    }

    static void onStay(ref localInstanceData data, IntPtr entity)
    {
        if (data.livesActivated)
        {
            IntPtr isPlayer = sIsPlayer(entity);

            // A zero pointer from sIsPlayer means the entity is not a player; the key is checked
            // on every call because it may appear or vanish at runtime.
            if (sGameKeyExists(data.lifeCapActiveKey) && !data.isOpen && isPlayer.ToInt64() != 0)
            {
                showTips(false);
                data.isOpen = true;
            }
        }
    }

    static void onExit(ref localInstanceData data, IntPtr entity)
    {
    }
}
