/*
 * Shows a two-part wall-run tip while the player is inside a trigger area, cycling through the
 * parts on a five-second loop. The host calls init once, then onEnter, onStay and onExit; all of
 * them share startTime in the per-instance data.
 */
using System;
using System.Runtime.InteropServices;

class Tip_WallrunDown
{
    public struct localInstanceData { 
        public float startTime;
    };

    static int getDataSize() {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data) {
        // A negative start time makes the first displayTip call take the restart branch.
        data.startTime = -1.0f;
    }

    static void displayTip(float time, ref localInstanceData data, float displayTime)
    {
        // Restarting records the current game time, so the next onStay sees an elapsed time near
        // zero.
        if (time < 0 || time > 5) // Need to show it for the first time
        {
            data.startTime = sGetGameTime();
            sDisplayText("Tip_WallRunDown.dds", "(1/2) While running along a wall...", displayTime);
        }
        else if (time > 2) // more than two seconds - show the second display
        {
            sDisplayText("Tip_WallRunDown2.dds", "(2/2) ...press </#1>CTRL </#0> to stop and slide down.", displayTime);
        }
        else // less than two seconds - show default text
        {
            sDisplayText("Tip_WallRunDown.dds", "(1/2) While running along a wall...", displayTime);
        }
    }

    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            displayTip(data.startTime, ref data, 0.5f);
        }
    }

    static void onStay(ref localInstanceData data, IntPtr entity)
    {
        if (sIsPlayer(entity).ToInt64() != 0) //If it's the player
        {
            float time = sGetGameTime() - data.startTime;
            displayTip(time, ref data, 0);
        }
    }

    static void onExit(ref localInstanceData data, IntPtr entity)
    {
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            // The fade only runs for the player.
            sFadeOutText(0.5f);
        }

    }

    [DllImport("__Internal")]
    static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal")]
    static extern void sDisplayText(string imgPath, string text, float time);

    [DllImport("__Internal")]
    static extern void sFadeOutText(float time);

    [DllImport("__Internal")]
    static extern float sGetGameTime();

};
