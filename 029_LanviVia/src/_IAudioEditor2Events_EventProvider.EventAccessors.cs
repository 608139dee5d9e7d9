namespace LanviVia
{
    /// <summary>
    /// The rest of _IAudioEditor2Events_EventProvider: the events of _IAudioEditor2Events_Event,
    /// each handed to its add_ and remove_ method.
    /// </summary>
    internal sealed partial class _IAudioEditor2Events_EventProvider
    {
        event _IAudioEditor2Events_DblClickEventHandler _IAudioEditor2Events_Event.DblClick
        {
            add { add_DblClick(value); }
            remove { remove_DblClick(value); }
        }

        event _IAudioEditor2Events_MouseDownEventHandler _IAudioEditor2Events_Event.MouseDown
        {
            add { add_MouseDown(value); }
            remove { remove_MouseDown(value); }
        }

        event _IAudioEditor2Events_MouseUpEventHandler _IAudioEditor2Events_Event.MouseUp
        {
            add { add_MouseUp(value); }
            remove { remove_MouseUp(value); }
        }

        event _IAudioEditor2Events_MouseMoveEventHandler _IAudioEditor2Events_Event.MouseMove
        {
            add { add_MouseMove(value); }
            remove { remove_MouseMove(value); }
        }

        event _IAudioEditor2Events_MeterEventHandler _IAudioEditor2Events_Event.Meter
        {
            add { add_Meter(value); }
            remove { remove_Meter(value); }
        }

        event _IAudioEditor2Events_BlockOperationEventHandler _IAudioEditor2Events_Event.BlockOperation
        {
            add { add_BlockOperation(value); }
            remove { remove_BlockOperation(value); }
        }

        event _IAudioEditor2Events_ChangePositionEventHandler _IAudioEditor2Events_Event.ChangePosition
        {
            add { add_ChangePosition(value); }
            remove { remove_ChangePosition(value); }
        }

        event _IAudioEditor2Events_EndPlayEventHandler _IAudioEditor2Events_Event.EndPlay
        {
            add { add_EndPlay(value); }
            remove { remove_EndPlay(value); }
        }

        event _IAudioEditor2Events_ChangePlayPositionEventHandler _IAudioEditor2Events_Event.ChangePlayPosition
        {
            add { add_ChangePlayPosition(value); }
            remove { remove_ChangePlayPosition(value); }
        }

        event _IAudioEditor2Events_EndOperationEventHandler _IAudioEditor2Events_Event.EndOperation
        {
            add { add_EndOperation(value); }
            remove { remove_EndOperation(value); }
        }

        event _IAudioEditor2Events_MarkerClickEventHandler _IAudioEditor2Events_Event.MarkerClick
        {
            add { add_MarkerClick(value); }
            remove { remove_MarkerClick(value); }
        }

        event _IAudioEditor2Events_NewMarkerEventHandler _IAudioEditor2Events_Event.NewMarker
        {
            add { add_NewMarker(value); }
            remove { remove_NewMarker(value); }
        }

        event _IAudioEditor2Events_GainChangeEventHandler _IAudioEditor2Events_Event.GainChange
        {
            add { add_GainChange(value); }
            remove { remove_GainChange(value); }
        }

        event _IAudioEditor2Events_ScaleXClickEventHandler _IAudioEditor2Events_Event.ScaleXClick
        {
            add { add_ScaleXClick(value); }
            remove { remove_ScaleXClick(value); }
        }

        event _IAudioEditor2Events_ScaleYClickEventHandler _IAudioEditor2Events_Event.ScaleYClick
        {
            add { add_ScaleYClick(value); }
            remove { remove_ScaleYClick(value); }
        }

        event _IAudioEditor2Events_ChangeMarkerEventHandler _IAudioEditor2Events_Event.ChangeMarker
        {
            add { add_ChangeMarker(value); }
            remove { remove_ChangeMarker(value); }
        }
    }
}
