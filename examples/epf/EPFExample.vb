''' <summary>
''' Does the DCM add-in host's part for FiveDEPFDataSrc, and no more: opens the database with the
''' INI file given, creates the plug-in by its ProgId and calls one of its members with the
''' database session (its tools ready) and an MSXML document, then prints what it returns.
'''   EPFExample INI template CLASS
'''   EPFExample INI get CLASS KEY [KEY ...]                      (several keys: GetMultiObjProperties)
'''   EPFExample INI set CLASS KEY [KEY ...] NAME=VALUE [...]     (the form's fields, tslepf_hd_NAME)
''' </summary>
Module EPFExample

    Function Main(ByVal args() As String) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("EPFExample INI template|get|set CLASS [KEY ...] [NAME=VALUE ...]")
            Return 2
        End If
        Dim HDBase As New HDocBase.Base()
        Dim sUser As String = "epf"
        Dim sPassword As String = ""
        Dim vDBActVer As Object = Reflection.Missing.Value
        If Not HDBase.InitTools(HDBase.OpenDB(sUser, sPassword, "3.2", False, args(0), "", vDBActVer)) Then
            Console.Error.WriteLine("Cannot open the database of " & args(0))
            Return 1
        End If
        Dim EPFSrc As AddInDCM.IEPFDataSrc = CType(CreateObject("FiveDEPFDataSrc.EPFDataSrc"), AddInDCM.IEPFDataSrc)
        Dim cKeyVals As New VBA.Collection()
        Dim xmlDoc As New MSXML2.DOMDocument30()
        xmlDoc.loadXML("<object/>")
        For i As Integer = 3 To args.Length - 1
            If args(i).Contains("=") Then
                Dim attrib As MSXML2.IXMLDOMElement = xmlDoc.createElement("attrib")
                attrib.setAttribute("name", "tslepf_hd_" & Split(args(i), "=", 2)(0))
                attrib.text = Split(args(i), "=", 2)(1)
                xmlDoc.documentElement.appendChild(attrib)
            Else
                cKeyVals.Add(args(i))
            End If
        Next
        Try
            Select Case args(1)
                Case "template"
                    Console.WriteLine(EPFSrc.GetObjFormTemplate(HDBase, args(2), Nothing))
                Case "get"
                    If cKeyVals.Count() = 1 Then
                        Console.WriteLine(EPFSrc.GetObjProperties(HDBase, args(2), cKeyVals.Item(1), xmlDoc).xml)
                    Else
                        Console.WriteLine(EPFSrc.GetMultiObjProperties(HDBase, args(2), cKeyVals, xmlDoc).xml)
                    End If
                Case "set"
                    If cKeyVals.Count() = 1 Then
                        EPFSrc.SetObjProperties(HDBase, args(2), cKeyVals.Item(1), xmlDoc)
                    Else
                        EPFSrc.SetMultiObjProperties(HDBase, args(2), cKeyVals, xmlDoc)
                    End If
                    Console.WriteLine("Saved.")
            End Select
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return 1
        Finally
            HDBase.CloseDB()
        End Try
        Return 0
    End Function

End Module
