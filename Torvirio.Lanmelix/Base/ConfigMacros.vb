' Expands $(name) macros in configuration XML. Macro definitions are read from the ConfigMacros
' section, and each value is itself expanded against the macros defined before it. Then every
' text, CDATA and attribute value under the Nodes element is rewritten in place. A private class
' keeps the name-to-value table and a set of regular expressions. Its entry point runs a combined
' regex, splits each match into macro runs and plain stretches, expands the runs, unescapes the
' plain parts and glues the pieces back together.
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports System.Collections
Imports System.Xml

Namespace Base


''' <summary>
''' Macro is an ASCI string which starts with the new 
''' one-character "$" symbol followed by the new substring 
''' "(". Closing parenthesis ends macro expression. Any string 
''' between "(" and ")" symbols is a name of the macro. After the 
''' "$(macro-name)" string CM engine replaces this macro 
''' expression in DB string by value defined in ConfigMacros section. 
''' Preceding macro begin symbols with the backslash symbol results 
''' in processing these symbols with no result as ordinary symbols.
''' </summary>
Public Module ConfigMacros


    Private Class CfgMacros
        Private macros As New Hashtable

        Public Sub New(ByVal htPredefMacros As Hashtable)
            If htPredefMacros IsNot Nothing Then
                Dim deMacro As DictionaryEntry
                For Each deMacro In htPredefMacros
                    ' Keys are upper-cased here as in Add, so two predefined names that differ
                    ' only in case make Hashtable.Add throw ArgumentException, and that exception
                    ' is not converted.
                    macros.Add(UCase(deMacro.Key), deMacro.Value)
                Next
            End If

            Dim sSlash As String = "\\"
            Dim sDoubleSlash As String = sSlash & sSlash
            regExDoubleEsc = New Regex(sDoubleSlash, RegexOptions.Compiled)

            Dim sNotSlash As String = "[^" & sSlash & "]"
            ' This consumes one non-backslash character, or matches the string start, instead of
            ' acting as a true lookbehind, so every backslash before a macro falls inside the
            ' match and its parity counts; Split later hands the consumed character back as plain
            ' text.
            Dim sLookBack As String = "(^|" & sNotSlash & ")"
            Dim sEscSlashes As String = "(" & sDoubleSlash & ")*"
            Dim sStartMacro As String = "\$\("
            Dim sWord As String = "\w+"
            Dim sMacro As String = sStartMacro & sWord & "\)"
            regExMacro = New Regex(sMacro, RegexOptions.Compiled)

            ' Matches a run of macros, each preceded by zero or more backslash pairs, so an odd
            ' backslash before "$(" keeps it from matching here.
            Dim sSplitter As String = sLookBack & "(" & sEscSlashes & sMacro & ")+"
            regExReplace = New Regex(sSplitter, RegexOptions.Compiled)

            Dim sEscMacroBegin As String = sSlash & sStartMacro
            regExEscMacroBegin = New Regex(sEscMacroBegin, RegexOptions.Compiled)

            ' Like the splitter, but each item may also be an escaped "\$(", so one match covers a
            ' whole mixed stretch for MacroExpanderAndUnescaper.
            Dim sComplex As String = sLookBack & "(" & sEscSlashes & "(" & sEscMacroBegin & "|" & sMacro & "))+"
            regExMacroOrEscape = New Regex(sComplex, RegexOptions.Compiled)
        End Sub

        Public ReadOnly Property ExpandedMacros() As Hashtable
            Get
                Return macros
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return macros.Count
            End Get
        End Property

        Public Sub Add(ByVal name As String, ByVal value As String)
            ' A Nothing name throws NullReferenceException at Trim before any check.
            name = name.Trim().ToUpper(CultureInfo.CurrentCulture)

            If name = String.Empty Then
                Dim msg As String = _
                 "Macro name can not be empty."""
                Throw New LanmelixException(msg)
            End If

            ' Hashtable.Add rejects a duplicate key with ArgumentException, which is rethrown as
            ' LanmelixException naming the macro.
            Try
                macros.Add(name, value)
            Catch ex As ArgumentException
                Dim msg As String = _
                    String.Format(CultureInfo.CurrentCulture, _
                    "'{0}' macro was already defined.", name)
                Throw New LanmelixException(msg)
            End Try
        End Sub

#Region "macros expanding & unescaping"

        Private regExDoubleEsc As Regex
        Private regExMacro As Regex
        Private regExReplace As Regex
        Private regExMacroOrEscape As Regex

        Private regExEscMacroBegin As Regex


        ''' <summary>
        ''' Breaks one regExMacroOrEscape match into plain parts (escs) and macro runs (patterns),
        ''' so escs(i) precedes patterns(i) and escs may hold one extra trailing part; for example
        ''' "a\\$(X)" gives escs ["a"] and patterns ["\\$(X)"].
        ''' </summary>
        Private Sub Split(ByVal txt As String, ByRef patterns As ArrayList, ByRef escs As ArrayList)
            patterns = New ArrayList()
            escs = New ArrayList()

            Dim mc As MatchCollection = regExReplace.Matches(txt)
            Dim lastIndex As Integer = 0

            Dim m As Match
            For Each m In mc
                Dim val As String = m.Value
                ' A value starting with a backslash or "$(" means the lookback matched the string
                ' start, so no character was consumed and nothing plain comes before it.
                If val(0) = "\" Or val.StartsWith("$(", StringComparison.CurrentCulture) Then
                    escs.Add(String.Empty)
                    patterns.Add(val)
                Else
                    ' Otherwise the first character is the consumed non-backslash, so it joins the
                    ' text since the previous match in the plain part and is dropped from the
                    ' pattern.
                    Dim s As String = txt.Substring(lastIndex, m.Index + 1 - lastIndex)
                    escs.Add(s)
                    Dim pattern As String = val.Substring(1)
                    patterns.Add(pattern)
                End If

                lastIndex = m.Index + m.Length
            Next

            If lastIndex < txt.Length Then
                Dim lastPart As String = txt.Substring(lastIndex, txt.Length - lastIndex)
                escs.Add(lastPart)
            End If

        End Sub

        Private Sub Expand(ByVal patterns As ArrayList)
            Dim i As Integer
            For i = 0 To patterns.Count - 1
                Dim pat As String = patterns(i)
                ' Pairs collapse before substitution, so backslashes inside a macro value are kept
                ' as written; continuing the example, "\\$(X)" becomes "\$(X)" and then "\"
                ' followed by the value of X.
                pat = regExDoubleEsc.Replace(pat, "\")
                pat = regExMacro.Replace(pat, AddressOf MacroValueReplacer)
                patterns(i) = pat
            Next
        End Sub

        Private Sub Unescape(ByVal escs As ArrayList)
            Dim i As Integer
            For i = 0 To escs.Count - 1
                Dim esc As String = escs(i)
                ' Only stretches outside macro runs reach here, so a lone "\$(" yields a literal
                ' "$(" and each remaining backslash pair becomes one backslash.
                esc = regExEscMacroBegin.Replace(esc, "$(")
                esc = regExDoubleEsc.Replace(esc, "\")
                escs(i) = esc
            Next
        End Sub

        Private Shared Function Glue(ByVal patterns As ArrayList, ByVal escs As ArrayList) As String
            Dim txt As String = ""
            Dim i As Integer
            For i = 0 To escs.Count - 1
                txt += escs(i)
                If i < patterns.Count Then
                    txt += patterns(i)
                End If
            Next
            Return txt
        End Function

        ''' <summary>
        ''' The replacement is single-pass, so values inserted by MacroValueReplacer are not scanned
        ''' again and a "$(" inside a value stays as it is.
        ''' </summary>
        Public Sub ExpandAllAndUnEscape(ByRef txt As String)
            txt = regExMacroOrEscape.Replace(txt, AddressOf MacroExpanderAndUnescaper)
        End Sub


        Public Function MacroValueReplacer(ByVal match As Match) As String
            Dim macroname As String = match.Value
            ' Strips the leading "$(" and trailing ")"; for example "$(Root)" gives "Root", which
            ' is looked up as "ROOT".
            Dim name As String = macroname.Substring(2, macroname.Length - 3)
            Dim val As String = macros(name.ToUpper(CultureInfo.CurrentCulture))

            ' The Hashtable returns Nothing for a missing key, so an undefined name throws instead
            ' of leaving the macro text in place.
            If val Is Nothing Then
                Dim msg As String = _
                    String.Format(CultureInfo.CurrentCulture, _
                    "'{0}' was not defined in the 'ConfigMacros' section." & vbCrLf & "If you want to use '$(' phrase not as a sign of calling macro, you must escape it: '\$('", name)
                Throw New LanmelixException(msg)
            End If

            Return val
        End Function

        Public Function MacroExpanderAndUnescaper(ByVal match As Match) As String
            Dim patterns As ArrayList
            patterns = Nothing
            Dim escs As ArrayList
            escs = Nothing
            ' Macro runs go through Expand and plain parts through Unescape, then Glue rebuilds
            ' the match in its original order.
            Split(match.Value, patterns, escs)
            Expand(patterns)
            Unescape(escs)
            Return Glue(patterns, escs)
        End Function

#End Region

    End Class

    Public Function ResolveMacros(ByVal xmlOptions As XmlDocument) As Hashtable
        Return ResolveMacros(xmlOptions, Nothing)
    End Function

    Public Function ResolveMacros( _
       ByVal xmlOptions As XmlDocument, _
       ByVal predefinedMacros As Hashtable) As Hashtable
        Dim cfgMacros As New CfgMacros(predefinedMacros)

        Dim xeConfMacros As XmlElement = _
          xmlOptions.SelectSingleNode( _
              "/TDXMPPConfiguration/TDXMPPConfig/ConfigMacros")

        BuildMacrosList(cfgMacros, xeConfMacros)
        ' Count includes predefined macros, so the early empty result and untouched Nodes happen
        ' only when neither the caller nor the section defines any macro.
        If cfgMacros.Count = 0 Then
            Return New Hashtable
        End If

        Dim xnNodes As XmlNode = xmlOptions.SelectSingleNode("/TDXMPPConfiguration/Nodes")

        ExpandMacros(cfgMacros, xnNodes)

        ' Returns the class's own table rather than a copy, holding upper-cased names and expanded
        ' values.
        Return cfgMacros.ExpandedMacros

    End Function

    Private Sub CheckMacroName(ByVal name As String)
        ' Any character outside \w rejects the name; a missing Name attribute gives an empty
        ' string, which passes here and is rejected by Add instead.
        Dim matches As MatchCollection = Regex.Matches(name, "[^\w]")

        If matches.Count > 0 Then
            Dim msg As String = _
                String.Format(CultureInfo.CurrentCulture, _
                "This name of macro is not proper: '{0}'", name)
            Throw New LanmelixException(msg)
        End If
    End Sub

    Private Sub BuildMacrosList( _
       ByVal macros As CfgMacros, _
       ByVal xe As XmlElement)

        If xe Is Nothing Then Return

        Dim x As XmlElement
        Dim nodes As XmlNodeList = xe.SelectNodes("Macro")
        ' Definitions are handled in document order and each is expanded before it is added, so a
        ' value may refer only to predefined or earlier macros, and a forward or self reference
        ' throws as undefined.
        For Each x In nodes
            Dim nm As String = x.GetAttribute("Name")
            CheckMacroName(nm)

            Dim val As String
            ' When both are present, the Value attribute takes precedence over the element's text.
            If x.HasAttribute("Value") Then
                val = x.GetAttribute("Value")
            Else
                val = x.InnerText
            End If

            macros.ExpandAllAndUnEscape(val)
            macros.Add(nm, val)
        Next

    End Sub

    Private Sub ExpandMacros(ByVal macros As CfgMacros, ByVal node As XmlNode)
        Dim nnType As XmlNodeType = node.NodeType
        If nnType = XmlNodeType.Text Or _
           nnType = XmlNodeType.CDATA Then
            ' VB passes the Value property ByRef by copy-in/copy-out, so the expanded text is
            ' written back into the node.
            macros.ExpandAllAndUnEscape(node.Value)
        End If

        Dim n As XmlNode
        For Each n In node.ChildNodes
            ExpandMacros(macros, n)
        Next

        If nnType = XmlNodeType.Element Then
            Dim attr As XmlNode
            ' An attribute node is neither Text nor CDATA, so its value is reached by recursing
            ' into its text child nodes.
            For Each attr In node.Attributes
                ExpandMacros(macros, attr)
            Next
        End If
    End Sub

End Module

End Namespace
