Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ClassGenerator
Imports Xunit

' A component for GenerateClassCode: only Add, Reset and Negate (HideBySig, as C# marks every
' method) are plain Public instance methods.
Public Class Calculator
    Public Function Add(ByVal a As Integer, ByVal b As Integer) As Integer
        Return a + b
    End Function
    Public Sub Reset()
    End Sub
    Public Overloads Function Negate(ByVal a As Integer) As Integer
        Return -a
    End Function
    Public Overridable Function Twice(ByVal a As Integer) As Integer
        Return 2 * a
    End Function
    Public Shared Function Zero() As Integer
        Return 0
    End Function
    Public Property Memory As Integer
End Class

Public Class FrmMainTests
    Implements IDisposable
    ''' <summary>
    ''' The test assembly itself holds Calculator, so choosing this file makes the form generate
    ''' CalculatorClient.vb.
    ''' </summary>
    Private Shared ReadOnly TestDll As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ClassGenerator.Tests.dll")
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test writes into its own random temp
    ''' folder, which Dispose deletes with its contents.
    ''' </summary>
    Private ReadOnly OutDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(OutDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(OutDir, True)
    End Sub

    ' Clicks toolbar button index as a user would: the ToolBar raises ButtonClick.
    Private Shared Sub Press(ByVal f As frmMain, ByVal index As Integer)
        ' OnButtonClick is protected, so reflection raises ButtonClick directly; index 0 is the
        ' open-file button and index 1 the generate button.
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ToolBar1, {New ToolBarButtonClickEventArgs(f.ToolBar1.Buttons(index))})
    End Sub

    ' Presses toolbar button 1 and answers the file dialog with its Open button and the given
    ' path, or with Cancel when the path is Nothing.
    Private Shared Function Choose(ByVal f As frmMain, ByVal fileName As String) As frmMain
        ' The timer starts before the press because the dialog is modal and Press does not return
        ' until it closes; a WinForms timer's Tick still fires while that dialog's message loop
        ' runs.
        Dim t As New Timer() With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The timer keeps ticking every 200 ms until some form is open, and
                               ' the first open form is then taken to be the dialog.
                               If Application.OpenForms.Count = 0 Then Return
                               t.Stop()
                               Dim dialog As Form = Application.OpenForms(0)
                               For Each c As Control In dialog.Controls
                                   ' The editable combo box is the dialog's file-name box, so the
                                   ' path is typed there before any button is pressed.
                                   If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then c.Text = fileName
                               Next
                               For Each c As Control In dialog.Controls
                                   ' The button is found by its caption, so Nothing answers with
                                   ' Cancel and any path with Open.
                                   If c.Text = If(fileName Is Nothing, "Cancel", "Open") Then CType(c, Button).PerformClick()
                               Next
                           End Sub
        t.Start()
        Press(f, 0)
        ' Returning the form lets a call chain straight into Press, as in Press(Choose(f,
        ' TestDll), 1).
        Return f
    End Function

    <Fact>
    Public Sub WindowOpensWithTwoToolbarImages()
        Using f As New frmMain()
            Assert.Equal("Proxy Class Generator for Components", f.Text)
            Assert.Equal(2, f.ToolBar1.Buttons.Count)
            Assert.Equal(2, f.ImageList1.Images.Count)
        End Using
    End Sub

    <Fact>
    Public Sub OpenFileShowsThePathAndClearsTheList_CancelKeepsThem()
        Using f As New frmMain()
            f.txtClassesGenerated.Text = "Old"
            Choose(f, TestDll)
            Assert.Equal(TestDll, f.lblFileName.Text)
            Assert.Equal("", f.txtClassesGenerated.Text)

            f.txtClassesGenerated.Text = "Old"
            ' Cancelling must leave both the shown path and the list from before unchanged.
            Choose(f, Nothing)
            Assert.Equal(TestDll, f.lblFileName.Text)
            Assert.Equal("Old", f.txtClassesGenerated.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GenerateWritesAClientClassForEveryType()
        Using f As New frmMain()
            f.txtOutputPath.Text = OutDir
            Press(Choose(f, TestDll), 1)
            Assert.Equal("Class Generation Complete", f.StatusBar1.Text)
            ' Each generated type name is listed on its own line, ending in CrLf.
            Assert.Contains("Calculator" & vbCrLf, f.txtClassesGenerated.Text)
            Dim code As String = File.ReadAllText(Path.Combine(OutDir, "CalculatorClient.vb"))
            ' The generated namespace is the type's namespace with "Client" appended.
            Assert.Contains("Namespace ClassGenerator.TestsClient", code)
            Assert.Contains("Public Class CalculatorClient", code)
            Assert.Contains("localReturn = oCalculator.Add(a", code)
        End Using
    End Sub

    <Fact>
    Public Sub GenerateWithoutADllDoesNothing()
        Using f As New frmMain()
            f.StatusBar1.Text = "Before"
            ' With no DLL chosen, generating only clears the status bar and lists nothing.
            Press(f, 1)
            Assert.Equal("", f.StatusBar1.Text)
            Assert.Equal("", f.txtClassesGenerated.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ATypeWithoutAParameterlessConstructorPutsTheErrorInTheStatusBar()
        ' Every type of this library takes constructor arguments.
        Dim dll As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "System.Resources.Extensions.dll")
        Using f As New frmMain()
            f.txtOutputPath.Text = OutDir
            Press(Choose(f, dll), 1)
            ' There is no space between the path and "error occurred", so the assertion matches
            ' the message text exactly as the form builds it.
            Assert.StartsWith("File " & dll & "error occurred. ", f.StatusBar1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OnlyPlainPublicMethodsAreWrappedWithTheirParametersAndReturn()
        ' Calling GenerateClassCode directly skips the form, and True means the file was written.
        Assert.True(GenRoutines.GenerateClassCode(GetType(Calculator), OutDir))
        Dim code As String = File.ReadAllText(Path.Combine(OutDir, "CalculatorClient.vb"))
        Assert.Contains("Function Add(ByVal a As Integer, ByVal b As Integer) As Integer", code)
        Assert.Contains("Dim oCalculator as New ClassGenerator.Tests.Calculator()", code)
        Assert.Contains("Dim localReturn as System.Int32", code)
        ' When a method has more than one parameter, the call is split with " _ ", CrLf and four
        ' tabs before each later argument.
        Assert.Contains("localReturn = oCalculator.Add(a, _ " & vbCrLf & vbTab & vbTab & vbTab & vbTab & "b)", code)
        Assert.Contains("Return localReturn", code)
        Assert.Contains("Sub Reset()", code)
        Assert.Contains("oCalculator.Reset()", code)
        Assert.Contains("localReturn = oCalculator.Negate(a)", code)
        ' Each wrapper catches errors and rethrows them inside a new Exception.
        Assert.Contains("Throw New Exception(""Error in "", Exc)", code)
        Assert.DoesNotContain("Twice", code)
        Assert.DoesNotContain("Zero", code)
        Assert.DoesNotContain("Memory", code)
        ' Methods inherited from Object, such as ToString, are not wrapped either.
        Assert.DoesNotContain("ToString", code)
    End Sub
End Class
