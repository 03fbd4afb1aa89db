/*
 * Shows a tip while a player entity is in a zone and hides it when one leaves. Each instance keeps
 * its state in localInstanceData. getDataSize reports that struct's size and init resets it.
 * onEnter builds one tip page from buffered text and displays it, freezing only on the first
 * entry. onExit hides the tip.
 */
using System;
using System.Runtime.InteropServices;

class Tip_WallrunSteadyBoost
{
    #region Advanced Tip API

    [DllImport( "__Internal" )]
    static extern IntPtr sIsPlayer( IntPtr player );

    [DllImport( "__Internal" )]
    static extern bool sInteruptable( IntPtr player );

    [DllImport ( "__Internal" )]
    static extern void sClearTips();

    [DllImport ( "__Internal" )]
    static extern void sAddTipPage( string imgPath, string text, float time );

    [DllImport ( "__Internal" )]
    static extern void sDisplayTip( bool freeze );

    [DllImport ( "__Internal" )]
    static extern void sHideTip();

    [DllImport ( "__Internal" )]
    static extern void sGetKeyNameFromInputType( System.Text.StringBuilder buffer, uint inputType );


    [DllImport ( "__Internal" )]
    static extern void sClearTipBuffer();

    [DllImport ( "__Internal" )]
    static extern void sTipBufferAddKeyNameFromInputType( uint inputType );

    [DllImport ( "__Internal" )]
    static extern void sTipBufferAddLocaleText( uint index );

    [DllImport ( "__Internal" )]
    static extern void sAddTipPageFromBuffer( float time );

    #endregion


    public struct localInstanceData
    {
        public float startTime;
        public bool isOpen;
        public bool opened;
    }

    /// <summary>
    /// Marshal.SizeOf gives the struct's marshalled size, not its managed size.
    /// </summary>
    static int getDataSize()
    {
        return Marshal.SizeOf( typeof( localInstanceData ) );
    }

    static void init( ref localInstanceData data )
    {
        data.startTime = -1.0f;
        data.isOpen = false;
        data.opened = false;
    }


    /// <summary>
    /// The buffer is cleared before it is filled, so the page holds only this call's three pieces,
    /// in this order: locale text, key name, then locale text.
    /// </summary>
    static void showTips( bool pause )
    {
        sClearTips();
        sClearTipBuffer();

        sTipBufferAddLocaleText( 37 );
        sTipBufferAddKeyNameFromInputType( 64 );
        sTipBufferAddLocaleText( 38 );

        sAddTipPageFromBuffer( 2.5f );

        sDisplayTip( pause );
    }

    static void onEnter( ref localInstanceData data, IntPtr entity )
    {
        if ( sIsPlayer( entity ).ToInt64() != 0 )
        {
            // opened is still false on the first entry, so only that entry passes true to freeze.
            // Later entries show the tip without freezing.
            showTips( !data.opened );
            data.isOpen = true;
            data.opened = true;
        }
    }

    static void onStay( ref localInstanceData data, IntPtr entity )
    {
    }

    static void onExit( ref localInstanceData data, IntPtr entity )
    {
        if ( sIsPlayer( entity ).ToInt64() != 0 )
        {
            sHideTip();
        }

        // Runs for every exiting entity, whether or not it is a player.
        data.isOpen = false;
    }

}
