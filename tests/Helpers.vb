Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Writes the program's config file next to the exe, in the layout that frmMain and
''' COM2TCP.LoadXML read, and finds the controls that a user would see.
''' </summary>
Public Module Helpers

    Public ReadOnly Property ConfigPath As String
        Get
            Return Path.Combine(Application.StartupPath, App.FILE_CONFIG)
        End Get
    End Property

    Public Function Bridge(ByVal id As Integer, ByVal com As String, ByVal host As String, ByVal port As Integer,
                           ByVal mode As VCOM2005.COM2TCP.EnumServerMode, Optional ByVal secure As String = "",
                           Optional ByVal user As String = "", Optional ByVal password As String = "",
                           Optional ByVal privateKey As String = "", Optional ByVal publicKey As String = "") As String
        Return String.Format("<cp1239{0}><cp1252>{1}</cp1252><cp1267>{2}</cp1267><cp1272>{3}</cp1272>" &
                             "<cp1287>3</cp1287><cp1349>{4}</cp1349><cp1370>{5}</cp1370><cp1395>{6}</cp1395>" &
                             "<cp1416>{7}</cp1416><cp1445>{8}</cp1445><cp1474>{9}</cp1474></cp1239{0}>",
                             id, com, host, port, CByte(mode), secure, user, password, privateKey, publicKey)
    End Function

    Public Sub WriteConfig(ParamArray bridges() As String)
        File.WriteAllText(ConfigPath, "<VCOM><NumberOfBridge><Config>" & bridges.Length & "</Config></NumberOfBridge>" &
                          String.Join("", bridges) & "</VCOM>")
    End Sub

    Public Function ConfigValue(ByVal node As String, ByVal parent As String) As String
        Return New VCOM2005.Process_XML(ConfigPath).XmlNodeValue(node, parent, "")
    End Function

    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Public Function Rows(ByVal main As Form) As List(Of VCOM2005.COM2TCP)
        Return Find(Of Control)(main, "Pannel").Controls.OfType(Of VCOM2005.COM2TCP).ToList()
    End Function

    ''' <summary>
    ''' Clicks the button; a message box that the click shows is closed, so that no test waits on
    ''' it, and its caption is returned (Nothing when none showed).
    ''' </summary>
    Public Function Click(ByVal button As Button) As String
        Dim caption As String = Nothing
        Using closer As New Timer With {.Interval = 300}
            AddHandler closer.Tick, Sub()
                                        For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                                            caption = box.Text
                                            box.Close()
                                        Next
                                    End Sub
            closer.Start()
            button.PerformClick()
        End Using
        Return caption
    End Function

    Public Function Shown(ByVal main As Form) As Form
        main.Show()
        Application.DoEvents()
        Return main
    End Function

End Module
