' Manages the enabler-code license of one station in one database by specialising the licensing
' library's LicenseManager. The constructor fixes the database and station, then starts the base
' manager with the encoded license details, a license name made from the database name and station
' id, and the database's stations folder. GetLicenseProvider supplies a provider whose identity is
' built from the station id rather than the machine, and whose application data comes from one
' shared field. Evaluation licenses are turned off by both the flag and the factory.
' GetEnablerCodeAsync asks the base manager for a valid license under a fixed product id.
Option Explicit On
Option Strict On
Imports GaldeLio.Common6
Imports GaldeLio.Licensing6
Imports System.ComponentModel

Namespace Stations

    Public Class StationEnablerCodeManager
        Inherits Licensing6.LicenseManager

        ''' <summary>
        ''' Product id passed to GetValidLicenseAsync in GetEnablerCodeAsync.
        ''' </summary>
        Public Const LICENSE_PRODUCTID As Integer = 10115
        ''' <summary>
        ''' A class-level Dim is Private; the value is exposed only through the LicenseTypeString
        ''' override.
        ''' </summary>
        Dim _LicenseTypeString As String = "Station Enabler Code"
        ''' <summary>
        ''' Kept False to match GetEvaluationLicense, which returns Nothing.
        ''' </summary>
        Dim _IsEvaluationLicenseAllowed As Boolean = False
        Private ReadOnly _Database As MyriadDatabase
        ''' <summary>
        ''' Set once in the constructor; used in the license name and handed to every provider
        ''' GetLicenseProvider creates.
        ''' </summary>
        Private ReadOnly _StationId As Integer
        ''' <summary>
        ''' Passed unchanged to StartupEncoded as the encoded license details.
        ''' </summary>
        Public Const LIDETAILS As String = "XquspnMMpxihBoYTZ+VJXvzsp9pPozec8CMHXQCx7xg3GWsqrwnrnqHiIOsHaskEbFMndRasrouMbwP71MlcfPn+/KIG0Ymdpb48vmOczWaAnVZw53YpdVmZWhf3VV4gL3RHVNlSK1/dU/sjtacJjUmyFImbMn3oDctD7S2c4XXIb+U5GC8adDkGE4kHszozX11j1HfcxXJ0LNU8Vq7P6q/WoTR+piwACh7zxCYt/N2Xn9xQ4Zy9ySoeZTuIFbdmqR5gWuuAn1op5OPUzqBP95Tl9x96ixL36s0Sg0KEFkQorW57DDXZVry5UFWXd01qJDxVQNR6RBmOOkMyphOD4yVhrErB8GwzLJGJJfDGRIx538sGXoF6koPJtLpBXrKATAtFJmYo9sDDGN4jRaTPCVguuRvg7IQagJ5gcPDFGxRiejEOms88DDUM2TMbWdK7JqZdOjhzyZVUSty9XyjDtek8MhLiYvcxMMrm88BR9zBGhHMzFtUrGAHsQnErdUU3svR6OEHFyFJh5C3c4KPh4g+qbfdWPjxMDLYe4DuXtb+E7n4xz4xjQdurmfy3K1XvtJpG4UIluoS6QQjiD+J+7PEi/eixCq9xgtIkDuSwe8pOWtXwS4vIONXqG7IJyLq8ccw0S/ngCg9OXZIBvgFNO1jF3vPucUc5qk3oyZdUiCy/B8idiFfvALZi2diTIESyXxnNGFnxZiofh5MLGOBtpYgF8Ti+sTJGUyyZrZ1cLTQ+g5TZm8QBAOwveZL0zVGKxkIsmrOMti9JJbYa08BfkiodltCc03pAg4htFjzXmd/bNSMBq6S9qeNPFGT4DLPP01MOC1ew0Ne5vE4Sx4n1hi3Ri7SimTtNgk9k0ShISd4nLyozSwCxbRYsH7drZ3uss9UIFanItxM2dHvXLdkhQYaGjg1Dj6IyGxN3i6+QjPBcRrK/aXxQlZ/8WaKzgioPge2L9iOiSrtwNBPeSsHgYHrLuYVjrMU3NHNq9nLXiYUGey06wAhY3RornnSW7OuZoC0BwWQpe8YGjinVIc50voxhU9OVc1FER7jPi3YXM0uyQPZMDfiiDDNGwTXHv9GT/lP8RTF0qPSWpPnEP217sl0MB4lBi5cMmZVyStmflOwryIAjBxlO2PgnQ/jU70rmdSL056Ar5BI76tnwpTJyjuQV964fwZxkus5ToKsPckEifqiwRA83J1OH1GjUoUVYFv3J0SUlKwFiimQDgTq46NoslRSLzdSUVwxfnAsWe/arJ/Vu6cw8kI0nUETmW9kqyCxYGeySzSNHLs1h+p4li8CYr38b3mg/v0yK5Ke3AZ+7jk1r0I8ql+opMCRT6zd5YeWuYsfNzSWpYaYg1Y6Jejzav7oPP0dKaTA3z6BFBMLIXa7vONK1nn2scyQ/I5PqOD/1hvVRvjOUnmD/SWXv6gE2GoU2d2O9GcqkV1N1f5uBYA/k3TiU21iK6l4QbkTUYgGhncpPMoGq99ywJ0kSrWPLNBY6cYzXvoXCdjxfnkJh6boYkvU2AO+XiZqXMysinCNc/gyvt06sJ/6II+iQuikaiJzfMVhQ3F+DMejI2Aez3zJe377ghH+bx1IKM0uvURfOMmiO9agnHrkywU9qTYHYFfx2OJlfjjSujeJ8ECwE/Jx9GQaaK5jU8WBjeDaNV4z71eSn+AuHvjzMeDz19hOe5FjTn1OeGtXQopQSvi39HamGOZ7HjBs0XOYiLhqA1SihoiK+fakb6dlOuFJiRRgQwL4vsXUfdx/qUPDg3fo/G0Uzmdu+vozB3lXQCz3PJYJ0xLTZUlC86qw6d2KhNFQweP9YMbSGqMgTcxSc8EwPx9fYy+r+cWbXUm6ucE1XUIqDoTRtjAIGxYK1GM8W0YV5cn3mEoLVmg1AXEW/pAtblA9BTFKrvrWDWmC25KhgcuwLmQ7Zgcu9eKIyAjNaot5+kD2oLi0IPsROv5W2sQpBbG6TJ8CoJOTTw8KWlkeYML59wMjciMdkpf7N3Ho8qXJGKSUXUO4FZ7UzLMbwNiKiGc6XA1j3oxKRtNF7GOrsCM58con38fpHBYayYMDkdADqwj3hHUkY06sbsIiQxvdjOvxYzAxMDkL9e3xirHHtLhV5DkNtF1+VFf43iGFW0ZoDh6W4PDkbVXzRZFzUOvH1xIBLrXBybMD7zXwovzbK5wt6jsld+0G0iKkBfuOqj9I5C/OV9XpgsNzldT7e7rWxuxbfTyEoCs+kXVSVAu5sbHr3a0oc2EeOc0NSpHeEa7dk2jhSfWPZ4al0M2oVpsWepYY0Z+tv1SEO6nTwg6pY2VO6B96aDGZbDqzVu0ujaOJ9I6OQw2NCRzsSrsMuAw21Iz5bt/JgAJV5wUfvlGHyerWSPUBitVsMn6XLYcPkO9yGF1AZUg39RxTefNTi0bS0pZ/x6kc6ustIEm2VG/q7dCaUqj5lyo6KDI7HnOou1UudspXB6LqM1Sesi8fDilD0m0nYWwpPhwmziMU39ykDkjHw1kE3yC8ahTd3rJ6y7O62XFVLZVLjq/a2q+FKv35RQ+CDvbJW6KRt1/KqkGJFmyLMwtCc8Kbvwcj7C17qUhYVnAIVytIYZ2hhSLkhhWTfSVdJrZwNKz1YKMb4+L+7g5VV0BS667WIdOW6XRmLeOGGsByLA950uLVv3VeAYXEk9PKPSi02GgPaXeF7JeCxl7xDFXa9pKVjOeFfMzRZIq+QNPmtZwvbNrJz0K7pHYLiO8k/wkVcoDAW5VyTVeVRXwqlalG8e/FHSAzhMUpLlwoQrS30FIW2/a/aa3hjYJ5vPS0XjJK3CVttwgUQVRFvFav8P9Ln1w+IUT22vH/1/WRReXzSE7Fo7if/TNFCeU5YSQzEjR+O0uRiO1fJnycOin4T0OM+ee7jgDIqSTVtONHcjOceRJHqYHz2ZfnuOuDmtdGslkE9d1pI0ksWM4rIX2fICpJ+QOCWVkd/N4ASiBHvTH/ckSO1PKoEoxlpmQmKyddd2AO/OKfXWq/OyLoYQ3lYS+jeDQp6FUaThyuXWtMAZKgvBagXjTcgP6LgLKS6UWIKHEem1wmVMuS/xx1d+psERmHkXcfaqDds8aNuGXjacFb4jbVvFU0c9kZXsf/gA8j68ShQ5SFXk5DT/Ed2NTwIVYTZu9kZakFhN0TWiB8cNrMsVprmn2ZiSDzVsq4Ie2kBECIMM/YBHCzzEd8INxKyljswY1hDoprqSPLZmctz9Ns7u/nnrIczvJiepkHwb78s4EXjUYlqmQtPKjLV+OTKih/Md8YqhzueEfhqTSdR2+DnVBuKtHD3T2aRaX9g5zIuP/L6RQdN2eII/BZYADGNuo7JpeGksdp8fL6XWp+Vu/bCNuuhg9+IflSudfb4w3Eme571gCuWQWBjkv4YXFgZGFyl8m+uTSKBD6l3slJ1HvrEWRif22mXLJt344hmuF6UzOXbPzxAak8K/7UsRt45n4WpMklHBdrCyoWjICXf3h8o4pXMEPlaVqNT6HR1dhHAMNKTXLfSKWzEyGkUxoJcsM2twhcmpDfyIdf/hhPOSXodTHrmTndim64xeXEEDWuvqC3se/0vnvhE2JiUm8A9uvZ4TcvnGC1F17/nJHbze95z1BBrDrtFeosAAWfv4RwEqt3Wmig0ZqrjDN9Mtk4djB2FoHeoj2Vv6l5MrE4t4oc61s2i4hHJohlD19RFaNlho5K2Y0f8yRU0nbUJpBf+ajbEJtdthEUDTIwVvQme9OhDhQ2kMsbn5BSuZgA/eN5q6belBGcHUp76/nckAyp2y6qRQIEfGLmK30OgqE7g8u4wjiW58glIGZq5bOM/4ewn3r6AyCsE6dmysvrJXWUXrVjYHfw="

        ''' <summary>
        ''' Both fields are set before StartupEncoded, so any override reached from the base during
        ''' startup already sees the database and station id.
        ''' </summary>
        Public Sub New(database As MyriadDatabase, stationId As Integer)
            _Database = database
            _StationId = stationId
            ' Database "Studio" with station 5 gives "StationLicense-Studio-5". When
            ' DatabaseDescription is Nothing, the null-conditional yields Nothing and the name
            ' becomes "StationLicense--5".
            StartupEncoded(LIDETAILS, String.Format("StationLicense-{0}-{1}", _Database.DatabaseDescription?.DBName, _StationId.ToInvariantString), False, database.FileLocations.Stations)
        End Sub

        Protected Overrides ReadOnly Property LicenseTypeString As String
            Get
                Return _LicenseTypeString
            End Get
        End Property

        Protected Overrides ReadOnly Property IsEvaluationLicenseAllowed As Boolean
            Get
                Return _IsEvaluationLicenseAllowed
            End Get
        End Property

        Protected Overrides Function GetLicenseProvider(licenseParameters As String, licenseFile As String) As AuthenticatedLicenseProvider
            ' Each provider is bound to this manager's station id, so every provider built here
            ' reports the same station identity.
            Return New StationEnablerCodeProvider(licenseParameters, licenseFile, _StationId)
        End Function

        Friend Overrides Function GetEvaluationLicense(silentMode As Boolean) As RegistryEvaluationMonitor
            ' No evaluation monitor is offered, in line with IsEvaluationLicenseAllowed being
            ' False.
            Return Nothing
        End Function

        'We let the commercial management class to enter the secure code to validate a new major version so that people cant change this source to avoid purchase
        Public Async Function GetEnablerCodeAsync(forceRenewal As Boolean, silentMode As Boolean) As Task(Of Boolean)
            ' Passes forceRenewal and silentMode through with the fixed product id and license
            ' name, and returns the base manager's Boolean result unchanged.
            Dim result As Boolean = Await GetValidLicenseAsync(LICENSE_PRODUCTID, "MyriadPlayout5StationEnabler", forceRenewal, silentMode)
            Return result
        End Function
    End Class

    ''' <summary>
    ''' Provider for one station's enabler code; StationEnablerCodeManager creates it with the
    ''' station id.
    ''' </summary>
    Friend Class StationEnablerCodeProvider
        Inherits Licensing6.LicenseManager.LicManAuthenticatedProvider
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ReadOnly _StationId As Integer
        ''' <summary>
        ''' Shared, so one value serves every provider and every station. It stays Nothing until
        ''' code in this assembly assigns it.
        ''' </summary>
        Friend Shared SharedStationEnablerCodeApplicationData As String

        Public Overrides Function GetComputerID() As String
            ' The computer ID is built from the station id alone; station 5 gives "Station-5", so
            ' it does not vary between machines.
            Return "Station-" + _StationId.ToInvariantString
        End Function

        Public Sub New(xmlParameters As String, licenseFile As String, stationId As Integer)
            ' The base constructor receives the parameters and file before the station id is
            ' stored.
            MyBase.New(xmlParameters, licenseFile)
            _StationId = stationId
        End Sub

        Public Overrides Function GetApplicationData() As String
            ' Returns the shared field, so every station reports the same application data.
            Return SharedStationEnablerCodeApplicationData
        End Function
    End Class

End Namespace
