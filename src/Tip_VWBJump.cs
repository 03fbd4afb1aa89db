/*
 * Shows a two-part on-screen tip while the player stays in a zone, picking the part from game time
 * elapsed since a start time kept in per-instance data, and fades it out when the player leaves.
 * init sets startTime to -1 so the first display restarts the cycle, and onStay measures elapsed
 * time from startTime.
 */
using System;
using System.Runtime.InteropServices;

class Tip_VWBJump
{
    [DllImport("__Internal")]
    static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal")]
    static extern void sDisplayText(String imgPath, String text, float time);

    [DllImport("__Internal")]
    static extern void sFadeOutText(float time);

    [DllImport("__Internal")]
    static extern float sGetGameTime();

    private static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    private static void init(ref localInstanceData data)
    {
        data.startTime = -1.0f;
    }

    private static void displayTip(float time, ref localInstanceData data, float displayTime)
    {
        // Negative or over 5 seconds restarts the cycle at the current game time, so part 1 covers
        // 0 to 2 s and part 2 covers 2 to 5 s; for example, 6.0 shows part 1 and resets.
        if(time < 0.0f || time > 5.0f)
        {
            data.startTime = sGetGameTime();
            sDisplayText("Tip_VWBJump.dds", "(1/2) While </#2>boosting </#0>, look in a direction and tap </#1>SPACE </#0>to jump forward...", displayTime);
        }
        else if(time > 2.0f)
        {
            sDisplayText("Tip_VWBJump2.dds", "(2/2) ...or hold any </#1>Direction Key </#0>and tap </#1>SPACE </#0> to jump in that direction.", displayTime);
        }
        else
        {
            sDisplayText("Tip_VWBJump.dds", "(1/2) While </#2>boosting </#0>, look in a direction and tap </#1>SPACE </#0>to jump forward...", displayTime);
        }
    }

    private static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        // A non-zero pointer from sIsPlayer marks the player; other entities are ignored.
        if(sIsPlayer(entity).ToInt64() != 0)
        {
            displayTip(data.startTime, ref data, 0.5f);
        }
    }

    private static void onStay(ref localInstanceData data, IntPtr entity)
    {
        if(sIsPlayer(entity).ToInt64() != 0)
        {
            float time = sGetGameTime() - data.startTime;
            displayTip(time, ref data, 0.0f);
        }
    }

    private static void onExit(ref localInstanceData data, IntPtr entity)
    {
        if(sIsPlayer(entity).ToInt64() != 0)
        {
            sFadeOutText(0.5f);
        }
    }

    public struct localInstanceData
    {
        public float startTime;
    }
}
