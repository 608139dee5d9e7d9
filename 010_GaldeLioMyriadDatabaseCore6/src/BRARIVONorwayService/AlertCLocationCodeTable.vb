' Describes a whole AlertC location code table for XmlSerializer. Country, table code, version and
' release date come first, followed by AlertCLocationCodeRow elements and an optional extension.
' Each setter stores the value and then raises PropertyChanged with the property's name. The Order
' values 0 to 6 fix the element sequence on output.
Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/alertCLocationCodeTableExtension")>
    Public Class AlertCLocationCodeTable
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' countryId is integer text, like the codes in each row, and is written exactly as stored.
        ''' </summary>
        Private countryIdField As String

        Private countryNameField As String

        Private tableCodeField As String

        ''' <summary>
        ''' versionNumber has no DataType, so it is written as plain string text with no numeric
        ''' check.
        ''' </summary>
        Private versionNumberField As String

        ''' <summary>
        ''' Date is a value type, so an unset releaseDate holds Date.MinValue. Because there is no
        ''' Specified member, that value is still written.
        ''' </summary>
        Private releaseDateField As Date

        ''' <summary>
        ''' The rows live in a plain array, so adding a row means building and assigning a new
        ''' array.
        ''' </summary>
        Private alertCLocationCodeRowField() As AlertCLocationCodeRow

        Private _alertCLocationCodeTableExtensionField As _ExtensionType

        ''' <summary>
        ''' Every member has an Order, as XmlSerializer requires once any member uses one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=0)>
        Public Property countryId() As String
            Get
                Return Me.countryIdField
            End Get
            Set(value As String)
                Me.countryIdField = value
                Me.RaisePropertyChanged("countryId")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property countryName() As String
            Get
                Return Me.countryNameField
            End Get
            Set(value As String)
                Me.countryNameField = value
                Me.RaisePropertyChanged("countryName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=2)>
        Public Property tableCode() As String
            Get
                Return Me.tableCodeField
            End Get
            Set(value As String)
                Me.tableCodeField = value
                Me.RaisePropertyChanged("tableCode")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property versionNumber() As String
            Get
                Return Me.versionNumberField
            End Get
            Set(value As String)
                Me.versionNumberField = value
                Me.RaisePropertyChanged("versionNumber")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property releaseDate() As Date
            Get
                Return Me.releaseDateField
            End Get
            Set(value As Date)
                Me.releaseDateField = value
                Me.RaisePropertyChanged("releaseDate")
            End Set
        End Property

        ''' <summary>
        ''' Each array entry becomes its own alertCLocationCodeRow element directly under the table,
        ''' with no wrapping element. A Nothing array writes no rows.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("alertCLocationCodeRow", Order:=5)>
        Public Property alertCLocationCodeRow() As AlertCLocationCodeRow()
            Get
                Return Me.alertCLocationCodeRowField
            End Get
            Set(value As AlertCLocationCodeRow())
                ' Replacing the array raises PropertyChanged, but editing a row in place does not;
                ' each row raises its own events instead.
                Me.alertCLocationCodeRowField = value
                Me.RaisePropertyChanged("alertCLocationCodeRow")
            End Set
        End Property

        ''' <summary>
        ''' The extension comes last at Order 6, after all rows.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>
        Public Property _alertCLocationCodeTableExtension() As _ExtensionType
            Get
                Return Me._alertCLocationCodeTableExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._alertCLocationCodeTableExtensionField = value
                Me.RaisePropertyChanged("_alertCLocationCodeTableExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The string passed must equal the property name, because listeners match on it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
