/*
 * Shows a two-page tutorial tip while the player is inside a trigger. The enter, stay and exit
 * handlers pass a time to displayTip, which picks the page and draws it through native display
 * calls. The only per-instance state is the cycle start time, and init sets it to -1.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

unsafe class Tip_StartWallRun
{
    [DllImport("__Internal", EntryPoint = "sIsPlayer")]
    static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal", EntryPoint = "sDisplayText")]
    static extern void sDisplayText(string imgPath, string text, float time);

    [DllImport("__Internal", EntryPoint = "sFadeOutText")]
    static extern void sFadeOutText(float time);

    [DllImport("__Internal", EntryPoint = "sGetGameTime")]
    static extern float sGetGameTime();

    public struct localInstanceData
    {
        public float    startTime;
    };

    static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        data.startTime = -1.0f;
    }

    static void displayTip(float time, ref localInstanceData data, float displayTime)
    {
        // A time below 0 or above 5 seconds restarts the cycle at the current game time.
        // Otherwise, 3 seconds elapsed shows page two and 1.5 seconds shows page one.
        if(time < 0.0f || time > 5.0f) // the first time
            {
                data.startTime = sGetGameTime();
                sDisplayText("Tip_StartWallRun.dds", "(1/2) To start a </#2>Vertical Wallrun </#0>...",displayTime);
            }            
            else
                if(time > 2.0f)
                {
                    sDisplayText("Tip_StartWallRun2.dds", "(2/2) ...you need an upward force.",displayTime);
                }
                else
                {
                    sDisplayText("Tip_StartWallRun.dds", "(1/2) To start a </#2>Vertical Wallrun </#0>...",displayTime);
                }

    }
    
    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        // A nonzero result from the native check marks the entity as the player, and every other
        // entity is ignored.
        if(sIsPlayer(entity).ToInt64() != 0)
        {            
            // This passes the stored start time itself, not the elapsed time, so the -1 from init
            // lands in the restart branch.
            displayTip(data.startTime, ref data, 9999999.0f);
        }    
    }

    static void onStay(ref localInstanceData data, IntPtr entity)
    {
        if(sIsPlayer(entity).ToInt64() != 0)
        {            
            float time = sGetGameTime() - data.startTime;
            displayTip(time, ref data, 9999999.0f);
        }    
    }

    static void onExit(ref localInstanceData data, IntPtr entity)
    {
        if(sIsPlayer(entity).ToInt64() != 0)
        {        
            float time = sGetGameTime() - data.startTime;
            // On leaving, the current page stays up for 2 seconds instead of the near-unbounded
            // duration used while inside.
            displayTip(time, ref data, 2.0f);
        }            
    }
}
