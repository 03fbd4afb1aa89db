/*
 * Shows a control-hint tip while the player is inside an area and fades it out when the player
 * leaves, using native host calls for the player check, text display and game time. Per-instance
 * state lives in localInstanceData, sized by getDataSize and reset by init.
 */
using System;
using System.Runtime.InteropServices;

class Tip_ResetKeys
{
	[DllImport( "__Internal" )]
	static extern IntPtr sIsPlayer( IntPtr player );
	
	
	[DllImport( "__Internal" )]
	static extern void sDisplayText( string imgPath, string text, float time );	
	
	[DllImport( "__Internal" )]
	static extern void sFadeOutText( float time );
	
	[DllImport( "__Internal" )]
	static extern float sGetGameTime( );

 
	public struct localInstanceData 
	{
		public float startTime;
	};	
	
	/// <summary>
	/// Marshal.SizeOf measures the struct, so any added field changes the reported size.
	/// </summary>
	static int getDataSize()
	{
		return Marshal.SizeOf( typeof( localInstanceData ) );
	}
	
	static void init( ref localInstanceData data )
	{
		data.startTime = -1f;

	}
	
	static void displayTip( float time, ref localInstanceData data, float displayTime )
	{


		sDisplayText( "Tip_ResetKeys.dds", "You can always hit </#1>N </#0>to </#2>restart at last checkpoint, </#0>or </#1>L </#0>to </#2>restart Level", displayTime );
	}

	static void onEnter( ref localInstanceData data, IntPtr entity )
	{	
		if ( sIsPlayer( entity ) != IntPtr.Zero )
		{	
			// Entering passes a display time of 0.5; staying passes 0.
			displayTip( data.startTime, ref data, 0.5f );
		}
	}
	
	static void onStay( ref localInstanceData data, IntPtr entity )
	{	
		if ( sIsPlayer( entity ) != IntPtr.Zero )
		{	
			float t = sGetGameTime() - data.startTime;
			displayTip( t, ref data, 0.0f );	
		}
	}
	
	static void onExit( ref localInstanceData data, IntPtr entity )
	{		
		if ( sIsPlayer( entity ) != IntPtr.Zero )
		{
			// Fades the tip out over 0.5 when the player leaves.
			sFadeOutText( 0.5f );		
		}
	}
}
