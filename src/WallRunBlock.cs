using System;
using System.Runtime.InteropServices;

class WallRunBlock {
    public WallRunBlock(){
    }
    /// <summary>
    /// Per-instance state; its only field holds the hashed event name, filled by init and read by
    /// onEnter.
    /// </summary>
    public struct localInstanceData
    {
        public uint eventID;
    }

    public struct Vec3
    {
        public float x;
        public float y;
        public float z;
    };

    [DllImport ("__Internal")] static extern uint sHashString(string str);
    [DllImport ("__Internal")] static extern void sSendEventToEntity(IntPtr entity, uint eventID);

    /// <summary>
    /// Reports the marshalled byte size of the per-instance struct.
    /// </summary>
    static int getDataSize() {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data) {
        // The hash is computed once here so onEnter can reuse it; if init has not run, eventID is
        // still 0.
        data.eventID = sHashString("WallRunBlock");
    }

    /// <summary>
    /// Sends the stored hashed event to the entity.
    /// </summary>
    static void onEnter(ref localInstanceData data, IntPtr entity) {
        sSendEventToEntity(entity, data.eventID);
    }
}
