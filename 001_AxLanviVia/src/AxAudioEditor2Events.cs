// The event argument classes, delegates and COM event sink that AxAudioEditor2 uses: the sink
// receives the control's _IAudioEditor2Events calls and raises the wrapper's events.
namespace AxLanviVia
{
	using System;
	using System.Runtime.InteropServices;
	
	public class _IAudioEditor2Events_MouseDownEvent
	{
		public short button;
		public short shift;
		public int x;
		public int y;
		
		public _IAudioEditor2Events_MouseDownEvent(short button, short shift, int x, int y)
		{
			this.button = button;
			this.shift = shift;
			this.x = x;
			this.y = y;
		}
	}
	
	public delegate void _IAudioEditor2Events_MouseDownEventHandler(object sender, _IAudioEditor2Events_MouseDownEvent e);
	
	public class _IAudioEditor2Events_MouseUpEvent
	{
		public short button;
		public short shift;
		public int x;
		public int y;
		
		public _IAudioEditor2Events_MouseUpEvent(short button, short shift, int x, int y)
		{
			this.button = button;
			this.shift = shift;
			this.x = x;
			this.y = y;
		}
	}
	
	public delegate void _IAudioEditor2Events_MouseUpEventHandler(object sender, _IAudioEditor2Events_MouseUpEvent e);
	
	public class _IAudioEditor2Events_MouseMoveEvent
	{
		public short button;
		public short shift;
		public int x;
		public int y;
		
		public _IAudioEditor2Events_MouseMoveEvent(short button, short shift, int x, int y)
		{
			this.button = button;
			this.shift = shift;
			this.x = x;
			this.y = y;
		}
	}
	
	public delegate void _IAudioEditor2Events_MouseMoveEventHandler(object sender, _IAudioEditor2Events_MouseMoveEvent e);
	
	public class _IAudioEditor2Events_MeterEvent
	{
		public short levelLeft;
		public short levelRight;
		
		public _IAudioEditor2Events_MeterEvent(short levelLeft, short levelRight)
		{
			this.levelLeft = levelLeft;
			this.levelRight = levelRight;
		}
	}
	
	public delegate void _IAudioEditor2Events_MeterEventHandler(object sender, _IAudioEditor2Events_MeterEvent e);
	
	public class _IAudioEditor2Events_BlockOperationEvent
	{
		public short percent;
		
		public _IAudioEditor2Events_BlockOperationEvent(short percent)
		{
			this.percent = percent;
		}
	}
	
	public delegate void _IAudioEditor2Events_BlockOperationEventHandler(object sender, _IAudioEditor2Events_BlockOperationEvent e);
	
	public class _IAudioEditor2Events_MarkerClickEvent
	{
		public int num;
		
		public _IAudioEditor2Events_MarkerClickEvent(int num)
		{
			this.num = num;
		}
	}
	
	public delegate void _IAudioEditor2Events_MarkerClickEventHandler(object sender, _IAudioEditor2Events_MarkerClickEvent e);
	
	public class _IAudioEditor2Events_NewMarkerEvent
	{
		public int num;
		
		public _IAudioEditor2Events_NewMarkerEvent(int num)
		{
			this.num = num;
		}
	}
	
	public delegate void _IAudioEditor2Events_NewMarkerEventHandler(object sender, _IAudioEditor2Events_NewMarkerEvent e);
	
	public class _IAudioEditor2Events_GainChangeEvent
	{
		public float gain;
		
		public _IAudioEditor2Events_GainChangeEvent(float gain)
		{
			this.gain = gain;
		}
	}
	
	public delegate void _IAudioEditor2Events_GainChangeEventHandler(object sender, _IAudioEditor2Events_GainChangeEvent e);
	
	public class _IAudioEditor2Events_ChangeMarkerEvent
	{
		public int num;
		
		public _IAudioEditor2Events_ChangeMarkerEvent(int num)
		{
			this.num = num;
		}
	}
	
	public delegate void _IAudioEditor2Events_ChangeMarkerEventHandler(object sender, _IAudioEditor2Events_ChangeMarkerEvent e);
	
	/// <summary>
	/// Sink that AxAudioEditor2.CreateSink connects to the control; each event is passed to the
	/// wrapper's RaiseOn method with the wrapper as sender.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	public class AxAudioEditor2EventMulticaster : LanviVia._IAudioEditor2Events
	{
		private AxAudioEditor2 parent;
		
		public AxAudioEditor2EventMulticaster(AxAudioEditor2 parent)
		{
			this.parent = parent;
		}
		
		public virtual void DblClick()
		{
			EventArgs dblClickEvent = new EventArgs();
			parent.RaiseOnDblClick(parent, dblClickEvent);
		}
		
		public virtual void MouseDown(short button, short shift, int x, int y)
		{
			_IAudioEditor2Events_MouseDownEvent mouseDownEvent = new _IAudioEditor2Events_MouseDownEvent(button, shift, x, y);
			parent.RaiseOnMouseDownEvent(parent, mouseDownEvent);
		}
		
		public virtual void MouseUp(short button, short shift, int x, int y)
		{
			_IAudioEditor2Events_MouseUpEvent mouseUpEvent = new _IAudioEditor2Events_MouseUpEvent(button, shift, x, y);
			parent.RaiseOnMouseUpEvent(parent, mouseUpEvent);
		}
		
		public virtual void MouseMove(short button, short shift, int x, int y)
		{
			_IAudioEditor2Events_MouseMoveEvent mouseMoveEvent = new _IAudioEditor2Events_MouseMoveEvent(button, shift, x, y);
			parent.RaiseOnMouseMoveEvent(parent, mouseMoveEvent);
		}
		
		public virtual void Meter(short levelLeft, short levelRight)
		{
			_IAudioEditor2Events_MeterEvent meterEvent = new _IAudioEditor2Events_MeterEvent(levelLeft, levelRight);
			parent.RaiseOnMeter(parent, meterEvent);
		}
		
		public virtual void BlockOperation(short percent)
		{
			_IAudioEditor2Events_BlockOperationEvent blockOperationEvent = new _IAudioEditor2Events_BlockOperationEvent(percent);
			parent.RaiseOnBlockOperation(parent, blockOperationEvent);
		}
		
		public virtual void ChangePosition()
		{
			EventArgs changePositionEvent = new EventArgs();
			parent.RaiseOnChangePosition(parent, changePositionEvent);
		}
		
		public virtual void EndPlay()
		{
			EventArgs endPlayEvent = new EventArgs();
			parent.RaiseOnEndPlay(parent, endPlayEvent);
		}
		
		public virtual void ChangePlayPosition()
		{
			EventArgs changePlayPositionEvent = new EventArgs();
			parent.RaiseOnChangePlayPosition(parent, changePlayPositionEvent);
		}
		
		public virtual void EndOperation()
		{
			EventArgs endOperationEvent = new EventArgs();
			parent.RaiseOnEndOperation(parent, endOperationEvent);
		}
		
		public virtual void MarkerClick(int num)
		{
			_IAudioEditor2Events_MarkerClickEvent markerClickEvent = new _IAudioEditor2Events_MarkerClickEvent(num);
			parent.RaiseOnMarkerClick(parent, markerClickEvent);
		}
		
		public virtual void NewMarker(int num)
		{
			_IAudioEditor2Events_NewMarkerEvent newMarkerEvent = new _IAudioEditor2Events_NewMarkerEvent(num);
			parent.RaiseOnNewMarker(parent, newMarkerEvent);
		}
		
		public virtual void GainChange(float gain)
		{
			_IAudioEditor2Events_GainChangeEvent gainChangeEvent = new _IAudioEditor2Events_GainChangeEvent(gain);
			parent.RaiseOnGainChange(parent, gainChangeEvent);
		}
		
		public virtual void ScaleXClick()
		{
			EventArgs scaleXClickEvent = new EventArgs();
			parent.RaiseOnScaleXClick(parent, scaleXClickEvent);
		}
		
		public virtual void ScaleYClick()
		{
			EventArgs scaleYClickEvent = new EventArgs();
			parent.RaiseOnScaleYClick(parent, scaleYClickEvent);
		}
		
		public virtual void ChangeMarker(int num)
		{
			_IAudioEditor2Events_ChangeMarkerEvent changeMarkerEvent = new _IAudioEditor2Events_ChangeMarkerEvent(num);
			parent.RaiseOnChangeMarker(parent, changeMarkerEvent);
		}
	}
}
