using System;
using System.Runtime.InteropServices;

class Tip_ComfyWallRun
{
    /* This struct can store whatever info you want.
    * This doesn't need to be the same across all scripts, so change it as needed */
    public struct localInstanceData
    {
        public float startTime;
    };

    [DllImport("__Internal")]
    static extern IntPtr sIsPlayer(IntPtr player);

    [DllImport("__Internal")]
    static extern void sDisplayText(string imgPath, string text, float time);

    [DllImport("__Internal")]
    static extern void sFadeOutText(float time);

    [DllImport("__Internal")]
    static extern float sGetGameTime();


    /* getDataSize()
	* This function is exported and retuns the sizeof() of the instance data struct in bytes */
    static int getDataSize()
    {
        // The struct holds a single float, so this is 4 bytes.
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    /* init()
	* This function is exported and initializes the memory pointed to by the instance data pointer */
    static void init(ref localInstanceData data)
    {
        // A negative value marks the tip as never shown, and displayTip uses that to take its
        // first-display branch.
        data.startTime = -1.0f;
    }

    static void displayTip(float time, ref localInstanceData data, float displayTime)
    {
        if (time < 0.0f)
        {
            data.startTime = sGetGameTime();
            sDisplayText(
                "Tip_WallRunH.dds",
                "Get comfortable using what you have learned and then proceed",
                displayTime
            );
        }
        else
        {
            // just refresh the time a bit, dunno if this is needed
            sDisplayText(
                "Tip_WallRunH.dds",
                "Get comfortable using what you have learned and then proceed",
                displayTime
            );
        }
    }

    /* onEnter()
	* Exported function that is called once, when an entity enters the spherical area */
    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        // A nonzero pointer from sIsPlayer means the entity is the player.
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            // Passing startTime rather than an elapsed time means only the first entry after init
            // sees a negative value, so the start is recorded once and never reset on later
            // entries.
            displayTip(data.startTime, ref data, 0.5f);
        }
    }

    /* onStay()
	* Exported function that is called continuously, when an entity stays in the spherical area */
    static void onStay(ref localInstanceData data, IntPtr entity)
    {
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            // If onStay runs before any entry, startTime is still -1, so time comes out positive
            // and only the refresh branch runs.
            float time = sGetGameTime() - data.startTime;
            displayTip(time, ref data, 0.0f);
        }
    }

    /* onExit()
	* Exported function that is called once, when an entity exits the spherical area */
    static void onExit(ref localInstanceData data, IntPtr entity)
    {
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            sFadeOutText(0.5f);
        }
    }
}
