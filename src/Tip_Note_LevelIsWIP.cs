using System;
using System.Runtime.InteropServices;

/*
**  IMPORTANT: Do not overwrite this file, set the text in F_Lvl_PP_Babel_03.
**  Then overwrite &build this file and copy to the appropriate folder.
**  IMPORTANT: Do not rename things in this script or change the namespace.
*/

class Tip_Note_LevelIsWIP
{
    /// <summary>
    /// Every entry point is resolved from the host process ("__Internal"), so these signatures must
    /// match what the engine exports exactly.
    /// </summary>
    [DllImport("__Internal")]
    private static extern IntPtr sIsPlayer(IntPtr player);
    [DllImport("__Internal")]
    private static extern void sDisplayText(string imgPath, string text, float time);
    [DllImport("__Internal")]
    private static extern void sFadeOutText(float time);
    [DllImport("__Internal")]
    private static extern float sGetGameTime();

    /// <summary>
    /// Sized by getDataSize through Marshal.SizeOf, so adding a field changes the per-instance
    /// block size.
    /// </summary>
    public struct localInstanceData
    {
        public float startTime;
    }

    private static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData)); // DO NOT CHANGE!
    }

    private static void init(ref localInstanceData data)
    {
        // Negative start time marks the instance as not yet started.
        data.startTime = -1.0f;                  // \^.^/	DEFAULTS
    }

    /*
    **	Helper Functions
    **
    */

    static void displayTip(float time, ref localInstanceData data, float displayTime)
    {
        // The time and data parameters are never read here, so the tip shows the same regardless
        // of elapsed time.
        sDisplayText("Tip_Jump.dds", "</#1>Please Note: </#0>This level is being heavily re-constructed. The level has been designed for fastest possible decoration.", displayTime);
    }

    /*
    **	Callbacks
    **
    */

    private static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        // A non-zero pointer means a player, so other entities in the zone trigger nothing.
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            displayTip(data.startTime, ref data, 0.5f);
        }
    }
    
    private static void onStay(ref localInstanceData data, IntPtr entity)
    {
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            float time = sGetGameTime() - data.startTime;
            // A display time of zero, unlike the half second on entry.
            displayTip(time, ref data, 0.0f);
        }
    }

    private static void onExit(ref localInstanceData data, IntPtr entity)
    {
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            sFadeOutText(0.5f);
        }
    }
}
