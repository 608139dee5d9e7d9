/*
 * Wraps an ActiveX audio editor control in a Windows Forms AxHost so a form can host it, forward
 * property reads, property writes and method calls to it, and receive its notifications as .NET
 * events. AxHost drives the order: AttachInterfaces casts the created instance to IAudioEditor2
 * and stores it in ocx, then CreateSink connects an event sink built around this control to the
 * _IAudioEditor2Events connection point, and DetachSink disconnects it later. Every property
 * accessor and every public method first checks ocx and throws InvalidActiveXStateException,
 * naming itself and the kind of access, when ocx is null. Several overloads supply fixed default
 * arguments to the COM call, and the internal Raise methods relay incoming notifications to any
 * subscribed handlers.
 */
namespace AxLanviVia
{
	using System;
	using System.Runtime.InteropServices;
	using System.ComponentModel;
	using System.Windows.Forms;

    /// <summary>
    /// DefaultEvent makes DblClick the event the designer wires up when the control is
    /// double-clicked on a form. The Clsid attribute carries the COM class id, which is the same
    /// string the constructor passes to the base class, so the two must stay identical.
    /// </summary>
    [
      DefaultEvent("DblClick"),
      DesignTimeVisible(true),
      AxHost.Clsid("{0df1dff3-1cc4-40ea-8ed4-6ccc2b0ed970}")
    ]
    public class AxAudioEditor2 : AxHost
    {
		/// <summary>
		/// Typed reference to the hosted COM control, assigned only in AttachInterfaces. While it
		/// is null, every accessor and method throws InvalidActiveXStateException. Sub-objects such
		/// as AudioEditor2Scale or AudioEditor2Markers are returned straight from it, with nothing
		/// cached in this wrapper.
		/// </summary>
		private LanviVia.IAudioEditor2 ocx;

		/// <summary>
		/// Sink that receives the control's outgoing events. CreateSink constructs it with this
		/// wrapper, which hands it the instance whose internal Raise methods forward to
		/// subscribers.
		/// </summary>
		private AxAudioEditor2EventMulticaster eventMulticaster;

		/// <summary>
		/// Connection between ocx and the sink for the _IAudioEditor2Events interface, and
		/// DetachSink calls Disconnect on it. It stays null if CreateSink throws before assigning
		/// it.
		/// </summary>
		private AxHost.ConnectionPointCookie cookie;

        
        /// Constructor. Creates the underlying ActiveX control.
        public AxAudioEditor2 () : base("0df1dff3-1cc4-40ea-8ed4-6ccc2b0ed970")
        {
		}

        
        /// <summary>
        /// DispId 150 binds this property to the control's dispatch member. Hidden keeps the
        /// designer from writing its value into generated initialization code, so a value set at
        /// design time is not persisted and has to be assigned in code once the control exists.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(150)
        ]
		public virtual short TypeBorder
		{
			get
			{
				// The getter and setter share the same guard and differ only in the
				// ActiveXInvokeKind they report: PropertyGet here and PropertySet in the setter.
				// The exception therefore tells whether a read or a write was attempted before the
				// control was attached.
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("TypeBorder", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.TypeBorder;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("TypeBorder", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.TypeBorder = value;
				}
			}
		}
	
        
        /// <summary>
        /// Reads and writes go straight to ocx.MousePointer with no value kept in the wrapper, so
        /// each access is a call into the COM control.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(151)
        ]
		public virtual LanviVia.MousePointerConstants MousePointer
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("MousePointer", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.MousePointer;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("MousePointer", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.MousePointer = value;
				}
			}
		}
	
        
        /// <summary>
        /// String values pass through as given. The wrapper does no null or content checking, so
        /// the control alone decides what an empty or null value means.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(152)
        ]
		public virtual string MouseCustom
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("MouseCustom", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.MouseCustom;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("MouseCustom", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.MouseCustom = value;
				}
			}
		}
	
        
        /// <summary>
        /// Each read returns the control's current value rather than a copy held here, so a change
        /// made inside the COM control shows up on the next read.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(153)
        ]
		public virtual bool MouseEventsEnabled
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("MouseEventsEnabled", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.MouseEventsEnabled;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("MouseEventsEnabled", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.MouseEventsEnabled = value;
				}
			}
		}
	
        
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(154)
        ]
		public virtual LanviVia.TypeViewConstants TypeView
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("TypeView", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.TypeView;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("TypeView", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.TypeView = value;
				}
			}
		}
	
        
        /// <summary>
        /// TempDirectory and TempFileName, at DispIds 155 and 156, are plain string pass-throughs.
        /// Any validation of the directory or name is not done by this wrapper.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(155)
        ]
		public virtual string TempDirectory
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("TempDirectory", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.TempDirectory;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("TempDirectory", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.TempDirectory = value;
				}
			}
		}
	
        
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(156)
        ]
		public virtual string TempFileName
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("TempFileName", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.TempFileName;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("TempFileName", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.TempFileName = value;
				}
			}
		}
	
        
        /// <summary>
        /// UndoRedoCount has both a getter and a setter. UndoEnabled and RedoEnabled, which follow,
        /// have only getters, so assigning either of those does not compile.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(157)
        ]
		public virtual int UndoRedoCount
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("UndoRedoCount", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.UndoRedoCount;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("UndoRedoCount", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.UndoRedoCount = value;
				}
			}
		}
	
        
        /// <summary>
        /// Read-only with no setter: undo availability can only be observed here, and Undo further
        /// down is the call that acts.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(158)
        ]
		public virtual bool UndoEnabled
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("UndoEnabled", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.UndoEnabled;
				}
			}
		}
	
        
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(159)
        ]
		public virtual bool RedoEnabled
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("RedoEnabled", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.RedoEnabled;
				}
			}
		}

        
        /// <summary>
        /// Browsable(false) keeps this property out of the Properties window, on top of the Hidden
        /// serialization setting. The object-typed properties from DispId 200 onward are therefore
        /// reachable only from code.
        /// </summary>
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(200)
        ]
		public virtual LanviVia.AudioEditor2Scale ScaleX
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("ScaleX", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.ScaleX;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("ScaleX", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.ScaleX = value;
				}
			}
		}
	
        
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(201)
        ]
		public virtual LanviVia.AudioEditor2Scale ScaleY
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("ScaleY", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.ScaleY;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("ScaleY", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.ScaleY = value;
				}
			}
		}
	
        
        /// <summary>
        /// The setter hands a whole AudioEditor2Colors object to the control. The getter returns
        /// whatever object ocx gives back, and the wrapper makes no copy of it.
        /// </summary>
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(202)
        ]
		public virtual LanviVia.AudioEditor2Colors Colors
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Colors", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.Colors;
				}
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Colors", AxHost.ActiveXInvokeKind.PropertySet);
				}
				else
				{
					ocx.Colors = value;
				}
			}
		}
	
        
        /// <summary>
        /// From here through FileFormat at DispId 212, every property has only a getter. Each one
        /// returns a sub-object of the control whose own members do the work, and the wrapper only
        /// guards the fetch.
        /// </summary>
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(203)
        ]
		public virtual LanviVia.AudioEditor2FileInfo FileInfo
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("FileInfo", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.FileInfo;
				}
			}
		}
	
        
        /// <summary>
        /// DeviceInput and DeviceOutput share the AudioEditor2Device type and differ only in their
        /// DispIds, 204 and 205.
        /// </summary>
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(204)
        ]
		public virtual LanviVia.AudioEditor2Device DeviceInput
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("DeviceInput", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.DeviceInput;
				}
			}
		}
	
        
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(205)
        ]
		public virtual LanviVia.AudioEditor2Device DeviceOutput
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("DeviceOutput", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.DeviceOutput;
				}
			}
		}
	
        
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(206)
        ]
		public virtual LanviVia.AudioEditor2Recorder Recorder
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Recorder", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.Recorder;
				}
			}
		}
	
        
        /// <summary>
        /// The DispId goes from 206 to 208 here. The ids mirror the control's dispatch ids, so they
        /// stay as they are rather than being renumbered to close the gap.
        /// </summary>
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(208)
        ]
		public virtual LanviVia.AudioEditor2Transform Transform
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Transform", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.Transform;
				}
			}
		}
	
        
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(209)
        ]
		public virtual LanviVia.AudioEditor2Position Position
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Position", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.Position;
				}
			}
		}
	
        
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(210)
        ]
		public virtual LanviVia.AudioEditor2Channel Channels
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Channels", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.Channels;
				}
			}
		}
	
        
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(211)
        ]
		public virtual LanviVia.AudioEditor2Markers Markers
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Markers", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.Markers;
				}
			}
		}
	
        
        [
          Browsable(false),
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(212)
        ]
		public virtual LanviVia.AudioEditor2FileFormat FileFormat
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("FileFormat", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.FileFormat;
				}
			}
		}
	
        
        /// <summary>
        /// Read-only. No method in this wrapper inspects the value or throws because of it, so
        /// callers read it themselves.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(220)
        ]
		public virtual LanviVia.ErrorConstants LastErrorNum
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("LastErrorNum", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.LastErrorNum;
				}
			}
		}
	
        
        /// <summary>
        /// A read-only short whose meaning is defined by the control. It is passed through as a raw
        /// number and is not mapped to an enum.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(222)
        ]
		public virtual short Status
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Status", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				else
				{
					return ocx.Status;
				}
			}
		}

        /// <summary>
        /// From here the property bodies use fully qualified type names and this.ocx, but they
        /// follow the same rule as above: throw InvalidActiveXStateException when ocx is null,
        /// otherwise forward.
        /// </summary>
        [DispIdAttribute(290)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short RecordVisualizationType
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordVisualizationType", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.RecordVisualizationType;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordVisualizationType", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.RecordVisualizationType = value;
            }
        }
        
        /// <summary>
        /// MarkerBarEnabled and MarkerBackgroundEnabled, at DispIds 291 and 292, are bool
        /// pass-throughs with both getters and setters.
        /// </summary>
        [DispIdAttribute(291)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool MarkerBarEnabled
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MarkerBarEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MarkerBarEnabled;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MarkerBarEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MarkerBarEnabled = value;
            }
        }
        
        [DispIdAttribute(292)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool MarkerBackgroundEnabled
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MarkerBackgroundEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MarkerBackgroundEnabled;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MarkerBackgroundEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MarkerBackgroundEnabled = value;
            }
        }
    
        
        /// <summary>
        /// An int forwarded unchanged. No range is enforced here, so a zero or negative size
        /// reaches the control exactly as given.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(401)
        ]
        public virtual int FileBufferSize
        {
            get
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("FileBufferSize", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                else
                {
                    return ocx.FileBufferSize;
                }
            }
            set
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("FileBufferSize", AxHost.ActiveXInvokeKind.PropertySet);
                }
                else
                {
                    ocx.FileBufferSize = value;
                }
            }
        }
    
        
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(1001)
        ]
        public virtual bool PlaySpeedEnabled
        {
            get
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("PlaySpeedEnabled", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                else
                {
                    return ocx.PlaySpeedEnabled;
                }
            }
            set
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("PlaySpeedEnabled", AxHost.ActiveXInvokeKind.PropertySet);
                }
                else
                {
                    ocx.PlaySpeedEnabled = value;
                }
            }
        }
    
        
        /// <summary>
        /// A float forwarded unchanged. The wrapper does not link it to PlaySpeedEnabled at DispId
        /// 1001, so setting the percentage does not change the enabled flag.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(1002)
        ]
        public virtual float PlaySpeedPercent
        {
            get
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("PlaySpeedPercent", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                else
                {
                    return ocx.PlaySpeedPercent;
                }
            }
            set
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("PlaySpeedPercent", AxHost.ActiveXInvokeKind.PropertySet);
                }
                else
                {
                    ocx.PlaySpeedPercent = value;
                }
            }
        }
    
        
        /// <summary>
        /// MarkerToolTipEnabled, MarkerMouseEventEnabled and MarkerBitmapType, at DispIds 1005 to
        /// 1007, follow the same guarded pass-through pattern with getters and setters.
        /// </summary>
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(1005)
        ]
        public virtual bool MarkerToolTipEnabled
        {
            get
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("MarkerToolTipEnabled", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                else
                {
                    return ocx.MarkerToolTipEnabled;
                }
            }
            set
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("MarkerToolTipEnabled", AxHost.ActiveXInvokeKind.PropertySet);
                }
                else
                {
                    ocx.MarkerToolTipEnabled = value;
                }
            }
        }
    
        
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(1006)
        ]
        public virtual bool MarkerMouseEventEnabled
        {
            get
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("MarkerMouseEventEnabled", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                else
                {
                    return ocx.MarkerMouseEventEnabled;
                }
            }
            set
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("MarkerMouseEventEnabled", AxHost.ActiveXInvokeKind.PropertySet);
                }
                else
                {
                    ocx.MarkerMouseEventEnabled = value;
                }
            }
        }
    
        
        [
          DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
          DispId(1007)
        ]
        public virtual short MarkerBitmapType
        {
            get
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("MarkerBitmapType", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                else
                {
                    return ocx.MarkerBitmapType;
                }
            }
            set
            {
                if (ocx == null)
                {
                    throw new AxHost.InvalidActiveXStateException("MarkerBitmapType", AxHost.ActiveXInvokeKind.PropertySet);
                }
                else
                {
                    ocx.MarkerBitmapType = value;
                }
            }
        }

        
        /// <summary>
        /// Each event here is a field-like event raised only by its matching internal Raise method
        /// further down. That method passes along the sender and arguments it receives.
        /// </summary>
        public event System.EventHandler DblClick;

        
        /// <summary>
        /// The Event suffix on the three mouse events avoids declaring MouseDown, MouseUp and
        /// MouseMove, names that would hide the inherited Control events with those names.
        /// </summary>
        public event _IAudioEditor2Events_MouseDownEventHandler MouseDownEvent;

        
        public event _IAudioEditor2Events_MouseUpEventHandler MouseUpEvent;

        
        public event _IAudioEditor2Events_MouseMoveEventHandler MouseMoveEvent;

        
        /// <summary>
        /// Meter, BlockOperation, MarkerClick, NewMarker, GainChange and ChangeMarker use delegate
        /// types that carry event-specific argument objects. The remaining events use the standard
        /// EventHandler with EventArgs.
        /// </summary>
        public event _IAudioEditor2Events_MeterEventHandler Meter;

        
        public event _IAudioEditor2Events_BlockOperationEventHandler BlockOperation;

        
        public event EventHandler ChangePosition;

        
        public event EventHandler EndPlay;

        
        public event EventHandler ChangePlayPosition;

        
        public event EventHandler EndOperation;

        
        public event _IAudioEditor2Events_MarkerClickEventHandler MarkerClick;

        
        public event _IAudioEditor2Events_NewMarkerEventHandler NewMarker;

        
        public event _IAudioEditor2Events_GainChangeEventHandler GainChange;

        
		public event EventHandler ScaleXClick;
	
        
		public event EventHandler ScaleYClick;
	
        
        public event _IAudioEditor2Events_ChangeMarkerEventHandler ChangeMarker;

        
		/// <summary>
		/// This single-argument overload passes auFormatTypeUnknown as the format, so Open(f)
		/// behaves exactly like Open(f, auFormatTypeUnknown).
		/// </summary>
		public virtual void Open(string fileName)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Open", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Open(fileName, LanviVia.FormatTypeConstants.auFormatTypeUnknown);
		}
	
        
		public virtual void Open(string fileName, LanviVia.FormatTypeConstants formatType)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Open", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Open(fileName, formatType);
		}
	
        
		/// <summary>
		/// Forwards the frequency and channel-count enums to ocx.New unchanged.
		/// </summary>
		public virtual void New(LanviVia.FrequencyConstants frequency, LanviVia.ChannelsConstants nChannels)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("New", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.New(frequency, nChannels);
		}
	
        
		/// <summary>
		/// selected is forwarded as the second COM argument. This overload fixes the format at
		/// auFormatTypeUnknown, matching the one-argument Open.
		/// </summary>
		public virtual void Save(string fileName, bool selected)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Save", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Save(fileName, selected, LanviVia.FormatTypeConstants.auFormatTypeUnknown);
		}
	
        
		public virtual void Save(string fileName, bool selected, LanviVia.FormatTypeConstants formatType)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Save", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Save(fileName, selected, formatType);
		}
	
        
		/// <summary>
		/// Close leaves ocx assigned, so later calls on the wrapper still reach the same COM
		/// instance.
		/// </summary>
		public virtual void Close()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Close", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Close();
		}
	
        
		/// <summary>
		/// The parameterless Play sends auPlayTypeSelect. Call Play(playType) to pass any other
		/// PlayTypeConstants value.
		/// </summary>
		public virtual void Play()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Play", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Play(LanviVia.PlayTypeConstants.auPlayTypeSelect);
		}
	
        
		public virtual void Play(LanviVia.PlayTypeConstants playType)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Play", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Play(playType);
		}
	
        
		/// <summary>
		/// The parameterless Record sends auRecordTypeNew. The overload below passes any other
		/// RecordTypeConstants value straight through.
		/// </summary>
		public virtual void Record()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Record", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Record(LanviVia.RecordTypeConstants.auRecordTypeNew);
		}
	
        
		public virtual void Record(LanviVia.RecordTypeConstants recordType)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Record", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Record(recordType);
		}
	
        
		/// <summary>
		/// Stop, Pause and Continue take no arguments and forward directly. The wrapper keeps no
		/// transport state, so whether a given order of calls is accepted is up to the control.
		/// </summary>
		public virtual void Stop()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Stop", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Stop();
		}
	
        
		public virtual void Pause()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Pause", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Pause();
		}
	
        
		public virtual void Continue()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Continue", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Continue();
		}

        
		/// <summary>
		/// Returns the System.Array that the COM call produces for nSamples. The element type and
		/// layout are whatever the control marshals back, so callers cast accordingly.
		/// </summary>
		public virtual System.Array GetAudioArray(int nSamples)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("GetAudioArray", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			System.Array retVal = ocx.GetAudioArray(nSamples);
			return retVal;
		}
	
        
		/// <summary>
		/// array is passed by ref, so the control may replace the caller's array reference during
		/// the call, and the caller sees the replacement after it returns.
		/// </summary>
		public virtual void PutAudioArray(ref System.Array array)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("PutAudioArray", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.PutAudioArray(ref array);
		}

        
		/// <summary>
		/// ZoomIn, ZoomOut and ZoomFull take no arguments. Zoom(start, end) passes both ints as
		/// given, with no check here that start is below end.
		/// </summary>
		public virtual void ZoomIn()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("ZoomIn", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.ZoomIn();
		}
	
        
		public virtual void ZoomOut()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("ZoomOut", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.ZoomOut();
		}
	
        
		public virtual void ZoomFull()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("ZoomFull", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.ZoomFull();
		}
	
        
		public virtual void Zoom(int start, int end)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Zoom", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Zoom(start, end);
		}
	
        
		/// <summary>
		/// This method is declared virtual rather than override, so it hides Control.Refresh. A
		/// call through a Control-typed reference runs the base method instead of forwarding to
		/// ocx.Refresh.
		/// </summary>
		public virtual void Refresh()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Refresh", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Refresh();
		}
	
        
		/// <summary>
		/// This parameterless overload passes 100, so it is the same as calling ZoomVertical(100).
		/// </summary>
		public virtual void ZoomVertical()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("ZoomVertical", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.ZoomVertical(100);
		}
	
        
		public virtual void ZoomVertical(int procent)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("ZoomVertical", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.ZoomVertical(procent);
		}
	
        
		/// <summary>
		/// Forwards the target file name unchanged. Creating the file is left to the control.
		/// </summary>
		public virtual void SaveWaveImage(string fileBMP)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("SaveWaveImage", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.SaveWaveImage(fileBMP);
		}

        
		/// <summary>
		/// Undo and Redo do not consult UndoEnabled or RedoEnabled first. A caller that wants to
		/// avoid an unavailable step checks those properties itself.
		/// </summary>
		public virtual void Undo()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Undo", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Undo();
		}
	
        
		public virtual void Redo()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Redo", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Redo();
		}

        
		/// <summary>
		/// Copy, Cut and Paste forward to COM methods that are separate from CopyToClipboard and
		/// PasteFromClipboard below. The wrapper keeps both pairs distinct and adds nothing to
		/// either.
		/// </summary>
		public virtual void Copy()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Copy", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Copy();
		}
	
        
		public virtual void Cut()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Cut", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Cut();
		}
	
        
		public virtual void Paste()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Paste", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Paste();
		}
	
        
		public virtual void PasteFromFile(string fileName)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("PasteFromFile", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.PasteFromFile(fileName);
		}
	
        
		/// <summary>
		/// The two float factors are forwarded unchanged, in the same order the COM method takes
		/// them.
		/// </summary>
		public virtual void Mix(float amplifySelect, float amplifyPaste)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Mix", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Mix(amplifySelect, amplifyPaste);
		}
	
        
		/// <summary>
		/// The file name sits between the two factors, and that argument order is kept for the COM
		/// call.
		/// </summary>
		public virtual void MixFromFile(float amplifySelect, string fileNamePaste, float amplifyPaste)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("MixFromFile", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.MixFromFile(amplifySelect, fileNamePaste, amplifyPaste);
		}

        
		public virtual void PasteFromClipboard()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("PasteFromClipboard", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.PasteFromClipboard();
		}
	
        
		public virtual void CopyToClipboard()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("CopyToClipboard", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.CopyToClipboard();
		}
	
        
		public virtual void DeleteSelect()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("DeleteSelect", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.DeleteSelect();
		}
	
        
		/// <summary>
		/// This parameterless overload uses auFrequency44100 and auChannels2 as the target.
		/// </summary>
		public virtual void ConvertSampleType()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("ConvertSampleType", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.ConvertSampleType(LanviVia.FrequencyConstants.auFrequency44100, LanviVia.ChannelsConstants.auChannels2);
		}
	
        
		public virtual void ConvertSampleType(LanviVia.FrequencyConstants frequency, LanviVia.ChannelsConstants channels)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("ConvertSampleType", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.ConvertSampleType(frequency, channels);
		}
	
        
		/// <summary>
		/// BeginOperations and EndOperations are separate calls, and nothing here pairs them. If
		/// code between them throws, EndOperations is skipped unless the caller wraps the sequence
		/// in try/finally.
		/// </summary>
		public virtual void BeginOperations()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("BeginOperations", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.BeginOperations();
		}
	
        
		public virtual void EndOperations()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("EndOperations", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.EndOperations();
		}

        
		/// <summary>
		/// Forwards the two strings to the control unchanged. The wrapper neither stores nor checks
		/// them.
		/// </summary>
		public virtual void Register(string bstrUser, string bstrPassword)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Register", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Register(bstrUser, bstrPassword);
		}

        /// Creates a connection point between the ActiveX control and the client.
        protected override void CreateSink()
        {
			// The sink is built before the cookie because ConnectionPointCookie needs the sink
			// object. If either step throws, the catch absorbs it and the control runs with no
			// event connection, so none of the events below fires.
			try
			{
				eventMulticaster = new AxAudioEditor2EventMulticaster(this);
				cookie = new AxHost.ConnectionPointCookie(ocx, eventMulticaster, typeof(LanviVia._IAudioEditor2Events));
			}
			catch (Exception)
			{
			}
		}

        /// Disconnects from the underlying ActiveX control's connection 
        // point.
        protected override void DetachSink()
        {
			try
			{
				// If cookie is null because CreateSink failed, this call throws and the empty
				// catch absorbs it.
				cookie.Disconnect();
			}
			catch (Exception)
			{
			}
		}

        /// Creates the wrappers to the underlying control's exposed 
        // COM types.
        protected override void AttachInterfaces()
        {
            try
            {
				// The cast fails if the created object does not implement IAudioEditor2. The catch
				// then leaves ocx null, so every later property or method throws
				// InvalidActiveXStateException.
				ocx = (LanviVia.IAudioEditor2) GetOcx();
			}
			catch (Exception)
			{
			}
		}

        /// <summary>
        /// Each Raise method checks for subscribers and invokes them before returning. They are
        /// internal, and the sink created in CreateSink receives this instance, which gives it
        /// access to them.
        /// </summary>
        internal void RaiseOnDblClick(object sender, System.EventArgs e)
        {
            if (DblClick != null)
                DblClick(sender, e);
		}

        
        internal void RaiseOnMouseDownEvent(object sender, _IAudioEditor2Events_MouseDownEvent e)
        {
			if (MouseDownEvent != null)
			{
				MouseDownEvent(sender, e);
			}
		}
	
        
        internal void RaiseOnMouseUpEvent(object sender, _IAudioEditor2Events_MouseUpEvent e)
        {
			if (MouseUpEvent != null)
			{
				MouseUpEvent(sender, e);
			}
		}
	
        
        internal void RaiseOnMouseMoveEvent(object sender, _IAudioEditor2Events_MouseMoveEvent e)
        {
			if (MouseMoveEvent != null)
			{
				MouseMoveEvent(sender, e);
			}
		}
	
        
        /// <summary>
        /// Handlers run in the order they subscribed. An exception from one stops the rest and
        /// propagates back to whoever called this method.
        /// </summary>
        internal void RaiseOnMeter(object sender, _IAudioEditor2Events_MeterEvent e)
        {
			if (Meter != null)
			{
				Meter(sender, e);
			}
		}
	
        
        internal void RaiseOnBlockOperation(object sender, _IAudioEditor2Events_BlockOperationEvent e)
        {
			if (BlockOperation != null)
			{
				BlockOperation(sender, e);
			}
		}
	
        
        internal void RaiseOnChangePosition(object sender, System.EventArgs e)
        {
			if (ChangePosition != null)
			{
				ChangePosition(sender, e);
			}
		}
	
        
        internal void RaiseOnEndPlay(object sender, System.EventArgs e)
        {
			if (EndPlay != null)
			{
				EndPlay(sender, e);
			}
		}

        
        internal void RaiseOnChangePlayPosition(object sender, System.EventArgs e)
        {
			if (ChangePlayPosition != null)
			{
				ChangePlayPosition(sender, e);
			}
		}
	
        
        internal void RaiseOnEndOperation(object sender, System.EventArgs e)
        {
			if (EndOperation != null)
			{
				EndOperation(sender, e);
			}
		}
	
        
        internal void RaiseOnMarkerClick(object sender, _IAudioEditor2Events_MarkerClickEvent e)
        {
			if (MarkerClick != null)
			{
				MarkerClick(sender, e);
			}
		}
	
        
        internal void RaiseOnNewMarker(object sender, _IAudioEditor2Events_NewMarkerEvent e)
        {
			if (NewMarker != null)
			{
				NewMarker(sender, e);
			}
		}
	
        
        internal void RaiseOnGainChange(object sender, _IAudioEditor2Events_GainChangeEvent e)
        {
			if (GainChange != null)
			{
				GainChange(sender, e);
			}
		}

        
        internal void RaiseOnScaleXClick(object sender, System.EventArgs e)
        {
			if (ScaleXClick != null)
			{
				ScaleXClick(sender, e);
			}
		}
	
        
        internal void RaiseOnScaleYClick(object sender, System.EventArgs e)
        {
			if (ScaleYClick != null)
			{
				ScaleYClick(sender, e);
			}
		}
	
        
        /// <summary>
        /// Like the other relays, this passes on the sender it receives rather than substituting
        /// this control.
        /// </summary>
        internal void RaiseOnChangeMarker(object sender, _IAudioEditor2Events_ChangeMarkerEvent e)
        {
			if (ChangeMarker != null)
			{
				ChangeMarker(sender, e);
			}
		}
	}
}
