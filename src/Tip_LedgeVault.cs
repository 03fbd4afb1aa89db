using System;
using System.Runtime.InteropServices;

/*

    Mono marshals strings to ASCII by default, so to get the actual char* pointer to the mod dll
    you need to either pin down the string with a fixed() expression in a function, or define it as a struct.
    As a struct, you need to also make sure the struct has a pack of one, or it will skip one every other char
    and get out of alignment with the array.

*/
class Tip_LedgeVault {

    /// <summary>
    /// Size = 32 fixes the block at 32 bytes even though only one char field is declared, so
    /// getDataSize reports 32 rather than the size of a single char.
    /// </summary>
    [StructLayout(LayoutKind.Explicit, Pack = 1, Size = 32)]
    public struct localInstanceData {
        [FieldOffset(0)] public char name;
    }
    
    static int getDataSize() {
        return Marshal.SizeOf(typeof(localInstanceData));
    }
    
    static void init(ref localInstanceData data) {
    }
    
    static void onEnter( ref localInstanceData data, IntPtr entity ) {
        // A nonzero return from sIsPlayer marks the entity as the player; any other entity
        // entering the zone shows nothing.
        if (sIsPlayer(entity).ToInt64() != 0)
            {
            // A time of 1000000000 keeps the tip up until onExit replaces it with the two-second
            // version.
            sDisplayText("Tip_Experiment.dds", "Press </#1>Space </#1>to </#2>VAULT </#0>over thin walls", 1000000000);
            }
    }
    
    static void onExit( ref localInstanceData data, IntPtr entity ) {
        if (sIsPlayer(entity).ToInt64() != 0)
            {
            sDisplayText("Tip_Experiment.dds", "Press </#1>Space </#1> to </#2>VAULT </#0>over thin walls", 2);
            }
    }
    
    // DLL backing functions: Mono lets you import functions from your mod DLL that point to modapi DLL exports.
    [DllImport("__Internal", EntryPoint="sIsPlayer")]
    static extern IntPtr sIsPlayer(IntPtr player);
    
    [DllImport("__Internal", EntryPoint="sDisplayText")]
    static extern void sDisplayText(string imgPath, string text, float time);
    
}
