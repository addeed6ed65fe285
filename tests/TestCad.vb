Imports System.Reflection
Imports System.Windows.Forms

' The program keeps its components, options and CAD connection in shared modules, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Runs the program's routines as the main window does and reads what the CAD stand-in saved.</summary>
Friend Module TestCad
    Private intFile As Integer

    ''' <summary>A new file path in a fresh temporary folder.</summary>
    Friend Function NewPath(ByVal strName As String) As String
        intFile += 1
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "gtx_tests", Process.GetCurrentProcess.Id & "_" & intFile)
        Directory.CreateDirectory(strDir)
        Return Path.Combine(strDir, strName)
    End Function

    ''' <summary>Builds the piece (0 the part, or a CreatePartInCad piece number) and returns the saved listing.</summary>
    Friend Function PartListing(ByVal objComponent As Object, Optional ByVal intPiece As Short = 0, Optional ByVal myAP As AssyPosition = Nothing) As String
        Dim strFile As String = NewPath("part.par")
        Assert.True(CreatePartInCad(objComponent, myAP, strFile, intPiece))
        Return File.ReadAllText(strFile)
    End Function

    ''' <summary>
    ''' Runs action while the modal dialogs it opens are answered: the save dialog with strFile, each
    ''' message box with answer. Returns the texts of the message boxes.
    ''' </summary>
    Friend Function Answering(ByVal strFile As String, ByVal answer As DialogResult, ByVal action As Action) As List(Of String)
        Dim colTexts As New List(Of String)
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Using tmr As New Timer With {.Interval = 50}
            AddHandler tmr.Tick,
                Sub()
                    For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                        If frm.GetType.Name = "MessageBoxForm" AndAlso frm.Visible Then
                            colTexts.Add(CStr(frm.GetType.GetField("msgbox_text", flags).GetValue(frm)))
                            frm.DialogResult = answer
                        End If
                    Next
                    Dim dlg As FileDialog = DefaultGTX.objGearTeq.SaveFileDialog1
                    Dim cbo As ComboBox = GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dlg)
                    If cbo.Visible Then
                        cbo.Text = strFile
                        CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dlg), Button).PerformClick()
                    End If
                End Sub
            tmr.Start()
            action()
        End Using
        Return colTexts
    End Function
End Module
