// The source (event) interface of the LanviVia type library, the delegates and event interface
// the runtime maps it to for the coclass, and the sink helper _IAudioEditor2Events_EventProvider
// advises with. The interface IID is the one the event provider connects to.
namespace LanviVia
{
	using System;
	using System.Runtime.InteropServices;
	
	/// <summary>
	/// Events of the AudioEditor2 control.
	/// </summary>
	[ComImport()]
	[Guid("F45CAE50-8F8C-405F-9310-6317E5EF72A4")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface _IAudioEditor2Events
	{
		[DispId(1)]
		void DblClick();
		
		[DispId(2)]
		void MouseDown([In] short Button, [In] short Shift, [In] int x, [In] int y);
		
		[DispId(3)]
		void MouseUp([In] short Button, [In] short Shift, [In] int x, [In] int y);
		
		[DispId(4)]
		void MouseMove([In] short Button, [In] short Shift, [In] int x, [In] int y);
		
		[DispId(5)]
		void Meter([In] short levelLeft, [In] short levelRight);
		
		[DispId(6)]
		void BlockOperation([In] short percent);
		
		[DispId(7)]
		void ChangePosition();
		
		[DispId(8)]
		void EndPlay();
		
		[DispId(9)]
		void ChangePlayPosition();
		
		[DispId(10)]
		void EndOperation();
		
		[DispId(11)]
		void MarkerClick([In] int num);
		
		[DispId(12)]
		void NewMarker([In] int num);
		
		[DispId(13)]
		void GainChange([In] float gain);
		
		[DispId(14)]
		void ScaleXClick();
		
		[DispId(15)]
		void ScaleYClick();
		
		[DispId(16)]
		void ChangeMarker([In] int num);
	}
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_DblClickEventHandler();
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_MouseDownEventHandler(short Button, short Shift, int x, int y);
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_MouseUpEventHandler(short Button, short Shift, int x, int y);
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_MouseMoveEventHandler(short Button, short Shift, int x, int y);
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_MeterEventHandler(short levelLeft, short levelRight);
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_BlockOperationEventHandler(short percent);
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_ChangePositionEventHandler();
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_EndPlayEventHandler();
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_ChangePlayPositionEventHandler();
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_EndOperationEventHandler();
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_MarkerClickEventHandler(int num);
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_NewMarkerEventHandler(int num);
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_GainChangeEventHandler(float gain);
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_ScaleXClickEventHandler();
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_ScaleYClickEventHandler();
	
	[ComVisible(false)]
	public delegate void _IAudioEditor2Events_ChangeMarkerEventHandler(int num);
	
	/// <summary>
	/// The events of _IAudioEditor2Events as .NET events; _IAudioEditor2Events_EventProvider
	/// connects each handler added.
	/// </summary>
	[ComEventInterface(typeof(_IAudioEditor2Events), typeof(_IAudioEditor2Events_EventProvider))]
	[ComVisible(false)]
	public interface _IAudioEditor2Events_Event
	{
		event _IAudioEditor2Events_DblClickEventHandler DblClick;
		
		event _IAudioEditor2Events_MouseDownEventHandler MouseDown;
		
		event _IAudioEditor2Events_MouseUpEventHandler MouseUp;
		
		event _IAudioEditor2Events_MouseMoveEventHandler MouseMove;
		
		event _IAudioEditor2Events_MeterEventHandler Meter;
		
		event _IAudioEditor2Events_BlockOperationEventHandler BlockOperation;
		
		event _IAudioEditor2Events_ChangePositionEventHandler ChangePosition;
		
		event _IAudioEditor2Events_EndPlayEventHandler EndPlay;
		
		event _IAudioEditor2Events_ChangePlayPositionEventHandler ChangePlayPosition;
		
		event _IAudioEditor2Events_EndOperationEventHandler EndOperation;
		
		event _IAudioEditor2Events_MarkerClickEventHandler MarkerClick;
		
		event _IAudioEditor2Events_NewMarkerEventHandler NewMarker;
		
		event _IAudioEditor2Events_GainChangeEventHandler GainChange;
		
		event _IAudioEditor2Events_ScaleXClickEventHandler ScaleXClick;
		
		event _IAudioEditor2Events_ScaleYClickEventHandler ScaleYClick;
		
		event _IAudioEditor2Events_ChangeMarkerEventHandler ChangeMarker;
	}
	
	/// <summary>
	/// One sink per added handler: only the delegate field of its event is set, and each call
	/// from the control is passed on to it.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	internal sealed class _IAudioEditor2Events_SinkHelper : _IAudioEditor2Events
	{
		public int m_dwCookie;
		public _IAudioEditor2Events_DblClickEventHandler m_DblClickDelegate;
		public _IAudioEditor2Events_MouseDownEventHandler m_MouseDownDelegate;
		public _IAudioEditor2Events_MouseUpEventHandler m_MouseUpDelegate;
		public _IAudioEditor2Events_MouseMoveEventHandler m_MouseMoveDelegate;
		public _IAudioEditor2Events_MeterEventHandler m_MeterDelegate;
		public _IAudioEditor2Events_BlockOperationEventHandler m_BlockOperationDelegate;
		public _IAudioEditor2Events_ChangePositionEventHandler m_ChangePositionDelegate;
		public _IAudioEditor2Events_EndPlayEventHandler m_EndPlayDelegate;
		public _IAudioEditor2Events_ChangePlayPositionEventHandler m_ChangePlayPositionDelegate;
		public _IAudioEditor2Events_EndOperationEventHandler m_EndOperationDelegate;
		public _IAudioEditor2Events_MarkerClickEventHandler m_MarkerClickDelegate;
		public _IAudioEditor2Events_NewMarkerEventHandler m_NewMarkerDelegate;
		public _IAudioEditor2Events_GainChangeEventHandler m_GainChangeDelegate;
		public _IAudioEditor2Events_ScaleXClickEventHandler m_ScaleXClickDelegate;
		public _IAudioEditor2Events_ScaleYClickEventHandler m_ScaleYClickDelegate;
		public _IAudioEditor2Events_ChangeMarkerEventHandler m_ChangeMarkerDelegate;
		
		public void DblClick()
		{
			if (m_DblClickDelegate != null)
			{
				m_DblClickDelegate();
			}
		}
		
		public void MouseDown(short Button, short Shift, int x, int y)
		{
			if (m_MouseDownDelegate != null)
			{
				m_MouseDownDelegate(Button, Shift, x, y);
			}
		}
		
		public void MouseUp(short Button, short Shift, int x, int y)
		{
			if (m_MouseUpDelegate != null)
			{
				m_MouseUpDelegate(Button, Shift, x, y);
			}
		}
		
		public void MouseMove(short Button, short Shift, int x, int y)
		{
			if (m_MouseMoveDelegate != null)
			{
				m_MouseMoveDelegate(Button, Shift, x, y);
			}
		}
		
		public void Meter(short levelLeft, short levelRight)
		{
			if (m_MeterDelegate != null)
			{
				m_MeterDelegate(levelLeft, levelRight);
			}
		}
		
		public void BlockOperation(short percent)
		{
			if (m_BlockOperationDelegate != null)
			{
				m_BlockOperationDelegate(percent);
			}
		}
		
		public void ChangePosition()
		{
			if (m_ChangePositionDelegate != null)
			{
				m_ChangePositionDelegate();
			}
		}
		
		public void EndPlay()
		{
			if (m_EndPlayDelegate != null)
			{
				m_EndPlayDelegate();
			}
		}
		
		public void ChangePlayPosition()
		{
			if (m_ChangePlayPositionDelegate != null)
			{
				m_ChangePlayPositionDelegate();
			}
		}
		
		public void EndOperation()
		{
			if (m_EndOperationDelegate != null)
			{
				m_EndOperationDelegate();
			}
		}
		
		public void MarkerClick(int num)
		{
			if (m_MarkerClickDelegate != null)
			{
				m_MarkerClickDelegate(num);
			}
		}
		
		public void NewMarker(int num)
		{
			if (m_NewMarkerDelegate != null)
			{
				m_NewMarkerDelegate(num);
			}
		}
		
		public void GainChange(float gain)
		{
			if (m_GainChangeDelegate != null)
			{
				m_GainChangeDelegate(gain);
			}
		}
		
		public void ScaleXClick()
		{
			if (m_ScaleXClickDelegate != null)
			{
				m_ScaleXClickDelegate();
			}
		}
		
		public void ScaleYClick()
		{
			if (m_ScaleYClickDelegate != null)
			{
				m_ScaleYClickDelegate();
			}
		}
		
		public void ChangeMarker(int num)
		{
			if (m_ChangeMarkerDelegate != null)
			{
				m_ChangeMarkerDelegate(num);
			}
		}
	}
}
