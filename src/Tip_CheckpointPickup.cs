using System;
using System.Runtime.InteropServices;
using System.Text;

class Tip_CheckpointPickup
{
    [StructLayout(LayoutKind.Sequential)]
    //! \brief local instance data for this entity script
    //! \attention  the data structure is stored per entity instance and is lost when the instance is destroyed
    public struct localInstanceData
    {
        public float startTime;
        public bool isOpen;
        public bool opened;
    }

    [DllImport("__Internal")] private static extern IntPtr sIsPlayer(IntPtr player);
    [DllImport("__Internal")] private static extern bool sInteruptable(IntPtr player);
    [DllImport("__Internal")] private static extern void sClearTips();
    [DllImport("__Internal")] private static extern void sAddTipPage(string imgPath, string text, float time);
    [DllImport("__Internal")] private static extern void sDisplayTip(bool freeze);
    [DllImport("__Internal")] private static extern void sHideTip();
    [DllImport("__Internal")] private static extern void sGetKeyNameFromInputType(StringBuilder buffer, uint inputType);
    [DllImport("__Internal")] private static extern void sClearTipBuffer();
    [DllImport("__Internal")] private static extern void sTipBufferAddKeyNameFromInputType(uint inputType);
    [DllImport("__Internal")] private static extern void sTipBufferAddLocaleText(uint index);
    [DllImport("__Internal")] private static extern void sAddTipPageFromBuffer(float time);

    static int getDataSize()
    {
        // The engine sizes each instance's state record from this value, so it must follow the
        // struct's sequential layout.
        return Marshal.SizeOf(typeof(localInstanceData));
    }
    //! \brief custom init of the per entity local  data structure
    static void init(ref localInstanceData data)
    {
        // A startTime of -1 marks that no time has been recorded yet.
        data.startTime = -1.0f;
        data.isOpen = false;
        data.opened = false;
    }
    //! \brief helper to display the tips
    static void showTips(bool pause)
    {
        // Both the page list and the text buffer are cleared first, so a re-entry replaces the old
        // pages rather than appending to them.
        sClearTips();
        sClearTipBuffer();
        // checkpoint text
        sTipBufferAddLocaleText(281);
        // Each page shows for 3 seconds, so both pages take about 6 seconds in total.
        sAddTipPageFromBuffer(3.0f);
        // respawn text
        sClearTipBuffer();
        sTipBufferAddLocaleText(282);
        sAddTipPageFromBuffer(3.0f);
        // request tip display
        sDisplayTip(pause);
    }
    //! \brief on enter event callback
    static void onEnter(ref localInstanceData data, IntPtr entity)
    {
        // only perform the lookup if the player is actually interacting with the object
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            // show the tips - pause only on the first visit
            showTips(!data.opened);
            data.isOpen = true;
            data.opened = true;
        }
    }
    //! \brief event callback for each update tick the player stays within the trigger
    static void onStay(ref localInstanceData data, IntPtr entity)
    {
        // do nothing here - see onEnter
    }
    //! \brief on exit event callback
    static void onExit(ref localInstanceData data, IntPtr entity)
    {
        // only perform the lookup if the player is actually interacting with the object
        if (sIsPlayer(entity).ToInt64() != 0)
        {
            // hide the tips again
            sHideTip();
        }
        // Cleared for any entity leaving, not just the player, while the player check above only
        // guards hiding the tips.
        data.isOpen = false;
    }
};
