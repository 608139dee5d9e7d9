Imports GaldeLio.Common6
Imports Xunit

Public Class SqlConnectionSettingsTests

    <Fact>
    Public Sub ParsesStandardStringAndRebuildsIt()
        Dim settings As New SqlConnectionSettings("Data Source=srv\inst;uid=u;Pwd=p;Provider=X;")

        Assert.Equal(SqlConnectionSettings.SettingsModeEnum.Standard, settings.SettingsMode)
        Assert.Equal("srv\inst", settings.ServerNameInstance)
        Assert.Equal(SqlConnectionSettings.AuthenticationModeEnum.SQLServer, settings.AuthenticationMode)
        Assert.Equal("u", settings.LoginName)
        Assert.Equal("p", settings.Password)
        Assert.Equal("Provider=X;", settings.AdditionalParameters)
        Assert.Equal("Data Source=srv\inst;uid=u;Pwd=p;Provider=X;Persist Security Info=False;", settings.ConnectionString)
    End Sub

    <Fact>
    Public Sub AuthenticationAndModeFollowTheGivenString()
        ' an Integrated Security entry that turns it on means Windows login
        Dim windows As New SqlConnectionSettings("Data Source=.;Integrated Security=True")
        Assert.Equal(SqlConnectionSettings.AuthenticationModeEnum.Windows, windows.AuthenticationMode)
        Assert.Equal("Data Source=.;Integrated Security=SSPI;Persist Security Info=False;", windows.ConnectionString)

        ' without a Data Source the string can't be split and is kept as given
        Dim advanced As New SqlConnectionSettings("Server=.;Database=x;Trusted_Connection=True")
        Assert.Equal(SqlConnectionSettings.SettingsModeEnum.Advanced, advanced.SettingsMode)
        Assert.Equal("Server=.;Database=x;Trusted_Connection=True", advanced.ConnectionString)
    End Sub

    <Fact>
    Public Sub IntegratedSecurityFalseKeepsTheSqlLogin()
        Dim settings As New SqlConnectionSettings("Data Source=srv;Integrated Security=False;uid=u;Pwd=p;")
        Assert.Equal(SqlConnectionSettings.AuthenticationModeEnum.SQLServer, settings.AuthenticationMode)
        Assert.Equal("Data Source=srv;uid=u;Pwd=p;Persist Security Info=False;", settings.ConnectionString)
    End Sub

    <Fact>
    Public Sub PasswordWithSemicolonStaysOneValue()
        Dim settings As New SqlConnectionSettings("Data Source=srv;uid=u;Pwd=p;")
        settings.Password = "a;b"
        Dim built As New System.Data.SqlClient.SqlConnectionStringBuilder(settings.ConnectionString)
        Assert.Equal("a;b", built.Password)
        Assert.Equal("u", built.UserID)
    End Sub

    ' Reading the XML back (SetXml) goes through XmlFn.ReadSettingFromXml(Of T), whose body names
    ' WPF's Color, so it can't run under Mono; the XML written is checked here.
    <Fact>
    Public Sub GetXmlHoldsTheFieldsOrTheWholeString()
        Dim standard As XElement = New SqlConnectionSettings("Data Source=srv;uid=u;Pwd=p;App=Q;").GetXml()
        Assert.Equal("Standard", standard.Element("settingsMode").Value)
        Assert.Equal("srv", standard.Element("serverNameInstance").Value)
        Assert.Equal("SQLServer", standard.Element("authenticationMode").Value)
        Assert.Equal("u", standard.Element("loginName").Value)
        Assert.Equal("p", standard.Element("password").Value)
        Assert.Equal("App=Q;", standard.Element("additionalParameters").Value)
        Assert.Null(standard.Element("connectionString"))

        Dim advanced As XElement = New SqlConnectionSettings("Server=.;Database=x").GetXml()
        Assert.Equal("Advanced", advanced.Element("settingsMode").Value)
        Assert.Equal("Server=.;Database=x", advanced.Element("connectionString").Value)
        Assert.Null(advanced.Element("serverNameInstance"))
    End Sub

    <Fact>
    Public Sub SetXmlKeepsSettingsWhenElementIsEmpty()
        Dim settings As New SqlConnectionSettings("Data Source=srv;uid=u;Pwd=p;")
        Dim before As String = settings.ConnectionString
        Assert.False(settings.SetXml(New XElement("sqlConnectionSettings")))
        Assert.False(settings.SetXml(Nothing))
        Assert.Equal(before, settings.ConnectionString)
    End Sub

End Class
