Imports System.Xml.Linq
Imports GaldeLio.MyriadSchedule6.Layouts
Imports Xunit

Namespace MyriadSchedule6

    ''' <summary>
    ''' A container's grid position read from a window layout and written back.
    ''' </summary>
    Public Class ContainerPositionTests

        <Fact>
        Public Sub PositionFromLayoutIsClampedAndWrittenBack()
            Dim layoutXml = XElement.Parse("<container xmlns=""http://schemas.galdelio.com/myriad/2016/windowLayout"" type=""tab"">" &
                                           "<position row=""-2"" column=""3"" rowSpan=""0"" columnSpan=""2"" /></container>")
            Dim position As New ContainerPosition
            Assert.True(position.SetXml(layoutXml.Elements.First))
            Assert.Equal({0S, 3S, 1S, 2S}, {position.Row, position.Column, position.RowSpan, position.ColumnSpan})

            Dim reread As New ContainerPosition
            Assert.True(reread.SetXml(position.GetXml))
            Assert.Equal({0S, 3S, 1S, 2S}, {reread.Row, reread.Column, reread.RowSpan, reread.ColumnSpan})
            Assert.False(reread.SetXml(layoutXml))
        End Sub

    End Class

End Namespace
