namespace Inventor
{
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

	/// <summary>
	/// One instance of this sink is created per subscription, and usually only one of its delegates
	/// is set. Calls for any event whose delegate is null are ignored.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class IRxUserInputEvents_SinkHelper: Inventor.IRxUserInputEvents
	{
		/// <summary>
		/// Called when a command starts
		/// </summary>
		/// <param name="CommandID">The command ID of the command that is starting up</param>
		public void OnStartCommand ( Inventor.CommandIDEnum CommandID )
		{
			// When no handler is attached, the callback does nothing. This is because the source
			// invokes every method of the interface on each advised sink.
			if ( m_OnStartCommandDelegate != null )
			{
				m_OnStartCommandDelegate ( CommandID );
				return;
			}
		
		}


		/// <summary>
		/// Called when a command terminates
		/// </summary>
		/// <param name="CommandID">The command ID of the command that is terminating</param>
		public void OnStopCommand ( Inventor.CommandIDEnum CommandID )
		{
			if ( m_OnStopCommandDelegate != null )
			{
				m_OnStopCommandDelegate ( CommandID );
				return;
			}
		
		}


		/// <summary>
		/// The cookie starts at 0 until Advise assigns the real value. The constructor is internal,
		/// so only code in this assembly can create helpers.
		/// </summary>
		internal IRxUserInputEvents_SinkHelper()
		{
            m_dwCookie = 0;
			m_OnStartCommandDelegate = null;
			m_OnStopCommandDelegate = null;
		}


	    public IRxUserInputEvents_OnStartCommandEventHandler m_OnStartCommandDelegate;
	    public IRxUserInputEvents_OnStopCommandEventHandler m_OnStopCommandDelegate;
	    public int m_dwCookie;

	}

}
