Imports System.Globalization
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer

Namespace AutoPlayer

    ''' <summary>
    ''' True while an auto player item's play state is Playing.
    ''' </summary>
    Public Class PlayStateIsPlayingConverter
        Inherits MarkupValueConverter

        Public Overrides Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object
            Return TypeOf value Is AutoPlayerItem.ItemPlayStateEnum AndAlso CType(value, AutoPlayerItem.ItemPlayStateEnum) = AutoPlayerItem.ItemPlayStateEnum.Playing
        End Function

    End Class

End Namespace
