/*
 * Completes the level when a player entity enters, unless the hashed game key already exists. init
 * must run before onEnter, because onEnter only reads the hash stored in localInstanceData.
 */
using System.Runtime.InteropServices;

class LevelComplete
{
    [DllImport("__Internal", EntryPoint = "sIsPlayer")]
    static extern System.IntPtr sIsPlayer(System.IntPtr player);
    [DllImport("__Internal", EntryPoint = "sCompleteLevel")]
    static extern uint sCompleteLevel();
    [DllImport("__Internal", EntryPoint = "sHashString")]
    static extern uint sHashString(string str);
    [DllImport("__Internal", EntryPoint = "sGameKeyExists")]
    static extern bool sGameKeyExists(uint textKey);
    public struct localInstanceData
    {
        public uint hGates;
    }

    static int getDataSize()
    {
        return Marshal.SizeOf(typeof(localInstanceData));
    }

    static void init(ref localInstanceData data)
    {
        // The hash is computed once here, so each entry only passes the stored uint.
        data.hGates = sHashString("Gates");
    }
    static void onEnter(ref localInstanceData data, System.IntPtr entity)
    {
        // A non-zero pointer from sIsPlayer marks the entity as a player.
        if(sIsPlayer(entity).ToInt64() != 0)
        {
            // check if the Gates flag has been set
            bool gateFlag = sGameKeyExists(data.hGates);
            // The level completes only while the key is absent; sCompleteLevel's return value is
            // ignored.
            if(!gateFlag)
            {
                sCompleteLevel();
            }
        }
    }
    /// <summary>
    /// Staying in or leaving the area has no effect.
    /// </summary>
    static void onStay(ref localInstanceData data, System.IntPtr entity)
    {
    }
    static void onExit(ref localInstanceData data, System.IntPtr entity)
    {
    }
}
