Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Shared steps of the master tests: the site root, the data check classes called directly
''' (on the settings MasterPages.LoadSettings loads), and the edit-then-register step of the master pages.
''' </summary>
Public Module MasterCheckSupport

    ''' <summary>The running program's site root, src/.</summary>
    Public Function SrcDirectory() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not File.Exists(Path.Combine(dir.FullName, "src", "Config", "BCPConfig.xml"))
            dir = dir.Parent
        End While
        Return Path.Combine(dir.FullName, "src")
    End Function

    ''' <summary>The program's settings file, src/Config/BCPConfig.xml.</summary>
    Public Function ConfigPath() As String
        Return Path.Combine(SrcDirectory(), "Config", "BCPConfig.xml")
    End Function

    ''' <summary>A data check of the table, initialised with the signed-in user row sOrgaID/sSyainNo.</summary>
    Public Function Check(tableName As String, orgaID As String, Optional syainNo As String = "admin", Optional competence As String = "3") As BizCardWEB.DataCheck_base
        LoadSettings()
        Dim dc As BizCardWEB.DataCheck_base = BizCardWEB.DataCheck_base.GetInstance(tableName)
        Dim adm As New Dictionary(Of String, String) From {{"sOrgaID", orgaID}, {"sSyainNo", syainNo}, {"iCompetence", competence}}
        Dim ogm As New Dictionary(Of String, String) From {{"sOrgaID", orgaID}}
        dc.Proc_init(adm, ogm, New Dictionary(Of String, String))
        Return dc
    End Function

    ''' <summary>The step's result on a copy of the program's settings with one text replaced; the program's settings are loaded again after it.</summary>
    Public Function OnChangedSettings(Of T)(oldText As String, newText As String, [step] As Func(Of T)) As T
        Dim settings As String = Path.GetTempFileName()
        File.WriteAllText(settings, File.ReadAllText(ConfigPath()).Replace(oldText, newText))
        Try
            BizCardWEB.clsSettingXML.ini(settings)
            Return [step]()
        Finally
            BizCardWEB.clsSettingXML.ini(ConfigPath())
            File.Delete(settings)
        End Try
    End Function

    ''' <summary>Opens the edit page with its fields, then posts the register page with the page's token.</summary>
    Public Function EditAndRegister(browser As WebClient, editPage As String, editFields As String(), registerPage As String, ParamArray fields As String()) As String
        Dim edit As String = WebClient.Text(browser.Post(editPage, editFields))
        Dim token As String = Regex.Match(edit, "name=""Token"" value=""([^""]*)""").Groups(1).Value
        Return WebClient.Text(browser.Post(registerPage, {"Token", token}.Concat(fields).ToArray()))
    End Function
End Module
