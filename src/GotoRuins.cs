/*
 * Gates a trip to the ruins behind a saved flag: init sets completedLevel from whether the hashed
 * key "CompletedLevel" exists, and each handler does nothing while it is false. Once it is set,
 * onEnter shows one tip page without pausing, and onStay calls sGotoRuins and hides the tip when a
 * player presses E. A player leaving hides the tip.
 */
using System;
using System.Runtime.InteropServices;

// C Functions
class GotoRuins
{
    public struct localInstanceData
    {
        public bool completedLevel;
    }

    [DllImport("__Internal")]
    private static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal")]
    private static extern void sGotoRuins();

    [DllImport("__Internal")]
    private static extern bool sKeyPressed(char key);

    [DllImport("__Internal")]
    private static extern void sClearTips();

    [DllImport("__Internal")]
    private static extern void sAddTipPage(string imgPath, string text, float time);

    [DllImport("__Internal")]
    private static extern void sDisplayTip(bool freeze);

    [DllImport("__Internal")]
    private static extern void sHideTip();

    [DllImport("__Internal")]
    private static extern uint sHashString(string str);

    [DllImport("__Internal")]
    private static extern bool sGameKeyExists(uint textKey);

    private static int getDataSize()
    {
        // Returns the struct's unmanaged size; a bool marshals as four bytes by default, so this
        // gives 4.
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    private static void init(ref localInstanceData data)
    {
        data.completedLevel = sGameKeyExists(sHashString(@"CompletedLevel"));
    }

    private static void showTips(bool pause)
    {
        // Clearing first stops pages from earlier calls from stacking with this one.
        sClearTips();

        sAddTipPage(@"Tip_ExploreLevel.dds", @"Press </#2>E </#0> to access the ruins", 1.3f);
        sDisplayTip(pause);
    }

    private static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        if (data.completedLevel)
        {
            showTips(false);
        }
    }

    private static void onStay(ref localInstanceData data, IntPtr entity)
    {
        if (data.completedLevel)
        {
            // A zero pointer from sIsPlayer means the entity is not a player, so nothing happens.
            if (sIsPlayer(entity) != IntPtr.Zero && sKeyPressed('E'))
            {
                sGotoRuins();
                sHideTip();
            }
        }
    }

    private static void onExit(ref localInstanceData data, IntPtr entity)
    {
        if (data.completedLevel)
        {
            if (sIsPlayer(entity) != IntPtr.Zero)
            {
                sHideTip();
            }
        }
    }
}
