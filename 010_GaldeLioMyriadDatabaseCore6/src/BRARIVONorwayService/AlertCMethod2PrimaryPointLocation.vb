' Wraps one AlertCLocation, plus an optional extension, as the primary point of an
' AlertCMethod2Point. Unlike AlertCMethod4PrimaryPointLocation it carries no offset, so the point
' is the location itself. Setters store the value and then raise PropertyChanged with the property
' name.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class AlertCMethod2PrimaryPointLocation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The getter returns this same object, so edits made through it fire PropertyChanged on
        ''' the AlertCLocation, not on this class.
        ''' </summary>
        Private alertCLocationField As AlertCLocation

        Private _alertCMethod2PrimaryPointLocationExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property alertCLocation() As AlertCLocation
            Get
                Return Me.alertCLocationField
            End Get
            Set(ByVal value As AlertCLocation)
                Me.alertCLocationField = value
                ' Only reassigning the whole AlertCLocation notifies listeners of this object.
                Me.RaisePropertyChanged("alertCLocation")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _alertCMethod2PrimaryPointLocationExtension() As _ExtensionType
            Get
                Return Me._alertCMethod2PrimaryPointLocationExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._alertCMethod2PrimaryPointLocationExtensionField = value
                Me.RaisePropertyChanged("_alertCMethod2PrimaryPointLocationExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Called from both setters after assignment. PropertyChangedEventArgs carries only the
        ''' name, so handlers read the new value back from the property.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
