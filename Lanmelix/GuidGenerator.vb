''' <summary>
''' XSLT extension object of the converting stylesheets (namespace
''' http://torvirio.com/namespaces/xsl-lanmelix-supp-script): a new GUID on every call, in the
''' form TOBIS gives them, e.g. {0C6F...}.
''' </summary>
Public Class GuidGenerator
    Public Function NewGuid() As String
        Return System.Guid.NewGuid().ToString("B").ToUpperInvariant()
    End Function
End Class
