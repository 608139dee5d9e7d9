' Distance units, with a Description attribute giving each member's label.
Imports System.ComponentModel
Public Enum DistanceEnum
    <Description("metres")> Metres
End Enum
