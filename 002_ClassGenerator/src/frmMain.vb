Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports Microsoft.VisualBasic
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Runtime.Remoting

Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim sFileName As String
    Dim bLoading As Boolean
    Dim sFileProcessedIndicator As String

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmMain)
    End Sub

#Region " ToolBarClick "
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Index follows the order of Buttons.AddRange: 0 is btnOpenFile, 1 is
        ' btnGenerateProxyClass. Reordering the buttons changes which action runs.
        Select Case (ToolBar1.Buttons.IndexOf(e.Button))
            Case 0
                OpenFile()
            Case 1
                GenerateProxyClass()
            Case Else

        End Select
    End Sub
#End Region

#Region "Open File"
    Sub OpenFile()
        'Open a specific file. Only a single file may be loaded at a time.
        OpenFileDialog1.Filter = "DLLs|*.dll"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            sFileName = OpenFileDialog1.FileName
            lblFileName.Text = sFileName
            ' Cleared so names listed for a previously loaded file don't mix with the next
            ' run.
            txtClassesGenerated.ResetText()
        Else
            Return
        End If
    End Sub
#End Region

    Sub GenerateProxyClass()
        StatusBar1.Text = ""
        Dim types() As System.Type
        Dim ass As [Assembly]
        ' An empty string and Nothing compare equal here, so nothing runs until a file has
        ' been chosen.
        If sFileName = "" Then Exit Sub
        Try
            ass = [Assembly].LoadFrom(sFileName)
            types = ass.GetExportedTypes()
            For i As Integer = 0 To types.Length - 1
                Dim t As Type = types(i)
                If t Is Nothing Then
                    MsgBox("Type was not found -- exiting")
                    Exit Sub
                End If
                txtClassesGenerated.Text &= t.Name & vbCrLf
                ' Each type writes its own file. An exception from any type jumps to the Catch
                ' and ends the loop, leaving earlier files in place.
                If GenRoutines.GenerateClassCode(t, txtOutputPath.Text) Then StatusBar1.Text = "Class Generation Complete"
            Next
        Catch ex As Exception
            StatusBar1.Text = "File " & sFileName & "error occurred. " & ex.Message
        Finally
            ass = Nothing
            GC.Collect()
        End Try


    End Sub


End Class
