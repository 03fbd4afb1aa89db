using System;
using System.Runtime.InteropServices;

class Tip_Experiment {
    #pragma warning disable 0649
    public struct localInstanceData {
        // startTime - time at which tip was first displayed
        public float startTime;
    };

    [DllImport("__Internal", EntryPoint="sIsPlayer")]
    static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal", EntryPoint="sDisplayText")]
    static extern void sDisplayText(string imgPath, string text, float time);

    [DllImport("__Internal", EntryPoint="sFadeOutText")]
    static extern void sFadeOutText(float time);

    [DllImport("__Internal", EntryPoint="sGetGameTime")]
    static extern float sGetGameTime();


    static int getDataSize() {
        // return the size of the localInstanceData struct so the runtime allocates us a buffer of the appropriate size
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data) {
        // set initial startTime to negative and then set it when we hit a trigger
        data.startTime = -1.0f;
    }

    static void displayTip(float time, ref localInstanceData data, float displayTime) {
        // Negative means the tip has never been shown. Only then is startTime recorded, so
        // re-entering the zone keeps the first display time.
        if (time < 0.0f) {
            // mark start time the current game time
            data.startTime = sGetGameTime();
            sDisplayText("Tip_Experiment.dds", "Get comfortable using what you have learned and then proceed", displayTime);
        }
        else {
            // keep displaying text
            sDisplayText("Tip_Experiment.dds", "Get comfortable using what you have learned and then proceed", displayTime);
        }
    }

    static void onEnter(ref localInstanceData data, IntPtr entity) {
        // dont do anything besides display the tip if its a player
        if (sIsPlayer(entity).ToInt64() != 0) {
            // Passing startTime itself means it is still -1 on the first entry, which takes the
            // recording branch; on later entries it is non-negative and the tip is only
            // redisplayed.
            displayTip(data.startTime, ref data, 0.5f);
        }
    }

    static void onStay(ref localInstanceData data, IntPtr entity) {
        if (sIsPlayer(entity).ToInt64() != 0) {
            // This is the elapsed time since the first display, normally zero or more. For
            // example, game time 12.0 with startTime 10.0 gives 2.0, so startTime is never reset
            // here.
            float currTime = sGetGameTime() - data.startTime;
            // A display time of 0 re-issues the tip each stay tick.
            displayTip(currTime, ref data, 0.0f);
        }
    }

    static void onExit(ref localInstanceData data, IntPtr entity) {
        if (sIsPlayer(entity).ToInt64() != 0) {
            // This fades over 0.5, matching the 0.5 used when the tip first appears.
            sFadeOutText(0.5f);
        }
    }
}
