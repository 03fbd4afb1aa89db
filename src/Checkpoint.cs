using System.Runtime.InteropServices;

internal class Checkpoint
{
    // importing native CsharpSDK functions
    [DllImport("__Internal", EntryPoint = "sIsPlayer")]
    private static extern System.IntPtr sIsPlayer(System.IntPtr player);

    /// <summary>
    /// Each native call receives the player handle returned by sIsPlayer, not the raw entity.
    /// </summary>
    [DllImport("__Internal", EntryPoint = "sSyncCheckpoint")]
    private static extern void sSyncCheckpoint(System.IntPtr player);

    [DllImport("__Internal", EntryPoint = "sStoreCheckpoint")]
    private static extern void sStoreCheckpoint(System.IntPtr player);

    // struct for local instance state data
    public struct localInstanceData
    {
        public bool hasTriggered; 
    }
    
    // reports to engine how much space to allocate in engine for each instance state
    private static int getDataSize()
    {
        // The engine allocates this many bytes per instance, so any field added to
        // localInstanceData grows every zone's state.
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    // called once when engine initializes an instance state
    private static void init(ref localInstanceData data)
    {
        data.hasTriggered = false;
    }

    // called once each time the player entity enters this entity
    // (src) => sync
    private static void onEnter(ref localInstanceData data, System.IntPtr entity)
    {
        if (!data.hasTriggered)
        {
            System.IntPtr player = sIsPlayer(entity);
            // A zero handle means the entity is not the player, so nothing is synced.
            if (player.ToInt64() != 0)
            {
                sSyncCheckpoint(player);
            }
        }
    }

    // called once for each update frame of the engine while player entity is within this entity
    private static void onStay(ref localInstanceData data, System.IntPtr entity)
    {
    }

    // called once each time the player entity exits this entity
    // (src) => store
    private static void onExit(ref localInstanceData data, System.IntPtr entity)
    {
        // The zone is marked triggered only on exit, and only when the exiting entity is the
        // player. Until then every player entry syncs again, and exits by other entities change
        // nothing.
        if (!data.hasTriggered)
        {
            System.IntPtr player = sIsPlayer(entity);
            if (player.ToInt64() != 0)
            {
                sStoreCheckpoint(player);
                data.hasTriggered = true;
            }
        }
    }
}
