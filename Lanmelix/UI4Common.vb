' Adapts a processing node's user interface to a shared CommonUI control, forwarding the current
' object, output XML, state, icon, accept button and parameters to the control held in m_ucCommUI.
' Subclasses must assign CommonUI before any of these members is used, because they dereference it
' without a check. Processing hands a copy of the input to the host node, runs the base
' processing, reloads the current log section, and then shows the node's input beside its output.
Imports Torvirio.Lanmelix.Base

Public Class UI4Common
    Inherits ProcessingNodeUI

    Private m_ucCommUI As CommonUI

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property CommonUI() As CommonUI
        Get
            Return m_ucCommUI
        End Get
        Set(ByVal Value As CommonUI)
            m_ucCommUI = Value
        End Set
    End Property

    Public Overrides Property CurrentObjectXmlId() As String
        Get
            Return m_ucCommUI.CurrentObjectByXmlId
        End Get
        Set(ByVal Value As String)
            m_ucCommUI.CurrentObjectByXmlId = Value
        End Set
    End Property

    Public Overrides Function OutputXml() As System.Xml.XmlElement
        Return m_ucCommUI.ProcessedXml
    End Function

    Protected Overrides Sub ChangeUIStateForControl(ByVal stateId As ProcessingNodeUI.StateId)
        Me.CommonUI.ProcessingState = stateId
    End Sub

    Public Overrides ReadOnly Property NodeStateIcon() As System.Drawing.Icon
        Get
            Return Me.CommonUI.NodeStateIcon
        End Get
    End Property


    Public Overrides ReadOnly Property AcceptButton() As System.Windows.Forms.IButtonControl
        Get
            Return m_ucCommUI.AcceptButton
        End Get
    End Property

    Public Overrides Sub InvalidateInput()
        ProcState = ProcessingNodeUI.StateId.NotInit
    End Sub

    Public Overrides Sub ValidateInput()
        ProcState = ProcessingNodeUI.StateId.InputValid
    End Sub

    Protected Overrides Sub ProcessUIRaw()
        HostNode.SetInput(Misc.CopyXml(InputXmlCopy), ProcessingNode.StartMode.Start)
        MyBase.ProcessUIRaw()
        Me.CommonUI.ReloadLog(HostNode.Logger.CurrentSection)
        Dim xeResOutput As System.Xml.XmlElement
        ' DoNotStart reads the output already produced by the run above instead of triggering the
        ' node again.
        xeResOutput = HostNode.GetOutput(ProcessingNode.StartMode.DoNotStart)
        m_ucCommUI.ShowXml(HostNode.InputXml, xeResOutput)
    End Sub

    Protected Overrides Sub ApproveRaw()
        MyBase.ApproveRaw()
        m_ucCommUI.ReloadLog(HostNode.Logger.CurrentSection)
    End Sub

    Public Overrides Sub Show()

    End Sub

    Public Overrides Sub SetUIParameters(ByVal xmlParameters As System.Xml.XmlElement)
        m_ucCommUI.SetUIParameters(xmlParameters)
    End Sub

    Public Function DBConvertedInfo4Node() As Torvirio.Lanmelix.Base.DBConvertedInfo
        ' The match is on the exact full type name, ignoring case, so a subclass of DomainsNode
        ' gets Nothing rather than its info.
        If StrComp(HostNode.GetType().FullName, "Torvirio.Lanmelix.DomainsNode", CompareMethod.Text) = 0 Then
            Return CType(Me.HostNode, DomainsNode).DBConvertedInfo4Node
        Else
            Return Nothing
        End If
    End Function

End Class
