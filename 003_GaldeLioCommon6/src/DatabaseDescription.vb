''' <summary>
''' Describes one known database: its type, connection string, name, version, and when and by which
''' software it was last accessed. A JSON round trip makes independent copies. The nested enum lists
''' the database kinds, plus alias names that reuse their numbers.
''' </summary>
Public Class DatabaseDescription
  Public Enum DatabaseTypeEnum
    Any = -1
    <ComponentModel.Description("User Security")> Directory = 10
    AutoTrackv3 = 11
    <ComponentModel.Description("Myriad v4")> StationDB4 = 22
    <ComponentModel.Description("Myriad v5/v6")> MyriadDB5 = 25
    Adverts = 2
    Advertsv3 = 12
    MV26QNXT = 14
    Scoopv3 = 19
    <ComponentModel.Description("Myriad News v4")> Scoopv4 = 20
    Nexusv1 = 31
    <ComponentModel.Description("Myriad Common Data v4")> MyriadData4 = 51
    <ComponentModel.Description("Myriad Logging v5/v6")> MyriadLogging5 = 55
    <ComponentModel.Description("Myriad News v6")> MyriadNews6 = 65
    ' Names callers use for the types above
    All = Any
    AutoTrack = AutoTrackv3
    Myriad = MyriadDB5
    MyriadDatabase = MyriadDB5
    MyriadMediaDatabase = MyriadDB5
    MyriadPlayout = MyriadDB5
    Music = MyriadDB5
    News = MyriadNews6
    MyriadVersion4SE = StationDB4
    MyriadV4SeDatabase = StationDB4
    V4SeSponsorCredits = StationDB4
    AnyMyriadDatabase = Any
    MyriadAutoTrack4 = StationDB4
  End Enum

  Public Property DatabaseType As DatabaseTypeEnum
  Public Property DatabaseSubType As Integer
  Public Property DBConnect As String = ""
  Public Property DBName As String = ""
  Public Property Description As String = ""
  Public Property Version As Single
  Public Property LastAccessedDateTime As DateTime
  Public ReadOnly Property LastAccessedDateTimeLocal As DateTime
    Get
      ' ToLocalTime treats a value of Unspecified kind as UTC and returns a value of Local kind
      ' unchanged.
      Return Me.LastAccessedDateTime.ToLocalTime
    End Get
  End Property
  Public Property LastAccessedSoftware As String = ""

  Public Overrides Function ToString() As String
    ' For example, DBName Station and Description Live give 'Station' 'Live'.
    Return String.Format("'{0}' '{1}'", Me.DBName, Me.Description)
  End Function

  Public Function GetCopy() As DatabaseDescription
    ' Serialising and then deserialising gives a copy that shares no references with this object.
    ' The read-only local time is written out but is recomputed on the copy rather than read back.
    Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of DatabaseDescription)( _
             Newtonsoft.Json.JsonConvert.SerializeObject(Me))
  End Function
End Class
