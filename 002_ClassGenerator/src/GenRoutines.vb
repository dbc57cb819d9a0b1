Imports System.CodeDom.Compiler
Imports System.CodeDom
Imports Microsoft.VisualBasic
Imports System.Reflection
Imports System.IO

#Region "Generation Routines"

Module GenRoutines

    ''' <summary>
    ''' Writes {CodePath}\{t.Name}Client.vb holding class {t.Name}Client in namespace
    ''' {t.Namespace}Client. For example, Shapes.Circle gives ShapesClient.CircleClient in
    ''' c:\Components\CircleClient.vb. No dot is inserted, and a type in the global namespace
    ''' gets just "Client".
    ''' </summary>
    Function GenerateClassCode(ByVal t As Type, ByVal CodePath As String) As Boolean
        ' This routine will generate the client side class. This is assuming the standard pattern for 
        '  invocation of the proxy class.

        Dim cuCompileUnit As New CodeCompileUnit()
        Dim nsCodeNamespace As New CodeNamespace(t.Namespace & "Client")

        Dim MethodReturn As Boolean

        Dim ctCodeType As New CodeTypeDeclaration(t.Name & "Client")
        Dim cstrConstructor As CodeConstructor = New CodeConstructor()
        Dim strMethodBody As String
        ' Dim line placed first in every generated method, so each call creates its own
        ' component instance. The type name is AssemblyQualifiedName cut before its first
        ' comma: "Shapes.Circle, Shapes, ..." becomes "Shapes.Circle".
        Dim strInstantiationSection As String
        Dim ObjectVariableName As String = "o" & t.Name

        Dim CodeProvider As New Microsoft.VisualBasic.VBCodeProvider()
        Dim VBICG As ICodeGenerator = CodeProvider.CreateGenerator()
        Dim NestedParams As Boolean = False
        Dim CodeFileATS As StreamWriter

        ' Levels of indentation -- makes a big difference in overall layout
        Dim Level1 As String = vbTab
        Dim Level2 As String = vbTab & vbTab
        Dim Level3 As String = vbTab & vbTab & vbTab
        Dim StringIndent As String = vbTab & vbTab & vbTab & vbTab

        '  open the output file
        CodeFileATS = New StreamWriter(CodePath & "\" & t.Name & "Client.vb", False)

        'setup the Dim statement
        '   Format is Dim o{Objectname} as New {Objectname}
        strInstantiationSection &= Level1 & "Dim " & ObjectVariableName & " as New " & Left(t.AssemblyQualifiedName, InStr(t.AssemblyQualifiedName, ",") - 1) & "()" & vbCrLf

        ' The output file is opened, overwriting any existing one, and the Dim line is built
        ' before this Try. Failures there reach the caller unwrapped.
        Try
            '   add the imports namespace statement
            nsCodeNamespace.Imports.Add(New CodeNamespaceImport("System.IO"))

            '   add the namespace to the compile unit
            cuCompileUnit.Namespaces.Add(nsCodeNamespace)

            '   now add the constructor to the class
            cstrConstructor.Attributes = CodeDom.MemberAttributes.Public
            ' GetConstructor returns Nothing when t has no public parameterless constructor.
            ' Reading .Name then throws, and the type is rejected. The generated "New ...()"
            ' needs that constructor as well.
            cstrConstructor.Name = t.GetConstructor(System.Type.EmptyTypes).Name

            ctCodeType.Members.Add(cstrConstructor)


            Dim Method As MethodInfo
            ' DeclaredOnly limits wrapping to methods declared on t itself; inherited methods
            ' are not forwarded.
            For Each Method In t.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly Or BindingFlags.InvokeMethod)
                ' The buffer is reset per method. The test below wraps only methods whose
                ' Attributes, HideBySig aside, equal exactly Public, so any other flag, such as
                ' SpecialName on property accessors or Virtual, excludes the method.
                strMethodBody = ""

                ' Is Function?
                If (Method.Attributes And Not MethodAttributes.HideBySig) = MethodAttributes.Public Then
                    ' Return a return value if this has return value value.
                    If Method.ReturnType.ToString = "System.Void" Then MethodReturn = False Else MethodReturn = True
                    '   this is a function
                    '  if looking at binary image, then must look at GenerateCode to see what is going on.
                    Dim proxyPublicMethod As CodeMemberMethod = New CodeMemberMethod()
                    Dim strParams As String = ""
                    Dim strFunctionComponent As String
                    proxyPublicMethod.Name = Method.Name
                    proxyPublicMethod.Attributes = MemberAttributes.Public
                    proxyPublicMethod.ReturnType = New CodeTypeReference(Method.ReturnType.FullName)

                    ' Loop through the parameters and add to the function declaration
                    strFunctionComponent = ""
                    strMethodBody = "Try" & vbCrLf
                    If MethodReturn = False Then
                        strMethodBody &= StringIndent & ObjectVariableName & "." & Method.Name
                    Else
                        strMethodBody &= StringIndent & "localReturn = " & ObjectVariableName & "." & Method.Name
                    End If
                    NestedParams = False
                    Dim Param As ParameterInfo
                    For Each Param In Method.GetParameters
                        proxyPublicMethod.Parameters.Add(New CodeParameterDeclarationExpression(Param.ParameterType, Param.Name))
                        ' The first parameter opens "(". Later ones start with ", _" plus a
                        ' line break and indent. Parameters a, b give "(a, _" and then "b".
                        ' The closing ")" is appended below, and methods without parameters
                        ' get "()".
                        If NestedParams = True Then
                            strFunctionComponent = ","
                            strFunctionComponent &= " _ " & vbCrLf & StringIndent
                        Else
                            strFunctionComponent = "("
                        End If
                        strFunctionComponent &= Param.Name
                        If strFunctionComponent <> "" Then
                            NestedParams = True
                            strParams &= strFunctionComponent
                        End If
                    Next Param

                    ctCodeType.Members.Add(proxyPublicMethod)
                    Dim statement As CodeSnippetStatement
                    statement = New CodeSnippetStatement(strInstantiationSection & vbCrLf)
                    proxyPublicMethod.Statements.Add(statement)
                    statement = Nothing

                    '   add the parameters
                    strMethodBody &= strParams

                    ' Statements are emitted in the order added: the instance Dim, then
                    ' localReturn, then the Try block. localReturn must be declared outside
                    ' the Try because it is returned after End Try.
                    If MethodReturn = True Then
                        statement = New CodeSnippetStatement("Dim localReturn as " & Method.ReturnType.ToString & vbCrLf)
                        proxyPublicMethod.Statements.Add(statement)
                        statement = Nothing
                        If strParams = "" Then
                            strMethodBody &= "()" & vbCrLf & vbCrLf
                        Else
                            strMethodBody &= ")" & vbCrLf & vbCrLf
                        End If
                    Else
                        If strParams = "" Then
                            strMethodBody &= "()" & vbCrLf & vbCrLf
                        Else
                            strMethodBody &= ")" & vbCrLf & vbCrLf
                        End If
                    End If

                    strMethodBody &= Level1 & "Catch Exc as Exception" & vbCrLf
                    strMethodBody &= Level2 & "Throw New Exception(""Error in "", Exc)" & vbCrLf
                    strMethodBody &= Level1 & "End Try" & vbCrLf & vbCrLf
                    If MethodReturn Then strMethodBody &= Level1 & "Return localReturn" & vbCrLf

                    statement = New CodeSnippetStatement(strMethodBody & vbCrLf)
                    proxyPublicMethod.Statements.Add(statement)
                End If
            Next

            nsCodeNamespace.Types.Add(ctCodeType)


            ' generate the code from the namespace and close the file
            VBICG.GenerateCodeFromCompileUnit(cuCompileUnit, CodeFileATS, New CodeGeneratorOptions())
            ' Close flushes the writer; without it the generated file can be left empty or
            ' truncated.
            CodeFileATS.Close()
        Catch ex As Exception
            CodeFileATS.Close()
            ' Only the message is passed on; the form shows it in the status bar.
            Throw New Exception(ex.Message)
        End Try

        Return True

    End Function

End Module

#End Region
