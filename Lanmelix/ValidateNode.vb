' Validates an XML document against rules held in the node's configuration, and returns a
' corrected copy of it. InitConfig must run first: it stores the Errors, StdLayers, Problems,
' Actions and Solutions sections and checks that each Error names an existing Problem and Action.
' ProcessRaw copies the input and builds a fresh Spots over the copy through InitData. When Spots
' finds a logical document, errors marked 'VDB' are merged into per-action bit flags and passed to
' Spots.ValidateLogicalDocument. Errors marked 'Own' go one by one to Spots handlers, chosen by
' problem name.
Imports Torvirio.Lanmelix.Base
Imports System.Xml

Public Class ValidateNode
  Inherits ProcessingNode


  Dim m_xeConfig As XmlElement
  Dim m_xeStdLayers As XmlElement
  Dim m_xeErrors As XmlElement
  Dim m_xeProblems As XmlElement
  Dim m_xeActions As XmlElement
  Dim m_xeSolutions As XmlElement
  Dim m_xeData As XmlElement
  Dim m_sProfile As String = ""

  Dim m_Spots As Spots
  ''' <summary>
  ''' Returns Nothing until InitData has run, and a new instance after each later InitData call.
  ''' </summary>
  Public ReadOnly Property Spots As Spots
    Get
      Return m_Spots
    End Get
  End Property

  Public Overrides Sub InitConfig(ByVal xmlConfig As System.Xml.XmlElement)
    MyBase.InitConfig(xmlConfig)
    InputClassInfos.FixClassInfo()
    OutputClassInfos.FixClassInfo()

    m_xeConfig = xmlConfig
    m_xeErrors = xmlConfig.SelectSingleNode("Errors")
    m_xeStdLayers = xmlConfig.SelectSingleNode("StdLayers")
    m_xeProblems = xmlConfig.SelectSingleNode("Problems")
    m_xeActions = xmlConfig.SelectSingleNode("Actions")
    m_xeSolutions = xmlConfig.SelectSingleNode("Solutions")
    m_sProfile = xmlConfig.SelectSingleNode("HDocDB/@IniFile").InnerText

    '------ Validation of <Errors> collection --------
    Dim xe As XmlElement
    ' Both lookups build an XPath by inserting the attribute text, so a name must match a Problem
    ' or Action Name attribute exactly.
    For Each xe In m_xeErrors.SelectNodes("Error")
      If m_xeProblems.SelectSingleNode("Problem[@Name='" & xe.GetAttribute("Problem") & "']") Is Nothing OrElse _
         m_xeActions.SelectSingleNode("Action[@Name='" & xe.GetAttribute("Action") & "']") Is Nothing Then
        ' Raised when either the Problem or the Action lookup finds nothing, so processing never
        ' starts with a dangling reference.
        Err.Raise(vbObjectError + 301, "TFMOValidateNode", "Invalid specification of <Errors> collection in Config.")
      End If
    Next

  End Sub

  Protected Overrides Function ProcessRaw(ByVal xmlInput As System.Xml.XmlElement) As System.Xml.XmlElement
    ValidateInputXml(xmlInput)

    '--- Создать рабочую копию (в итоге - выходной)
    '(иначе все входные файлы последнего корректора
    'изменятся)
    Dim xmlData As XmlElement = Misc.CopyXml(xmlInput)
    InitData(xmlData)
    '--------------
    If m_Spots.LogDoc IsNot Nothing Then
      Logger.Write(NodeName, ILogWriter.MessageType.InfoMessage, "", "TFMO Validation started.")
      ValidateLogDoc()
      Logger.Write(NodeName, ILogWriter.MessageType.InfoMessage, "", "TFMO Validation finished.")

      ' m_xeData is the working copy set by InitData, carrying whatever changes Spots made during
      ' validation.
      Return m_xeData

    Else
      Logger.Write(NodeName, ILogWriter.MessageType.InfoMessage, "", "TFMO Validation skipped.")
      Return xmlInput
    End If

  End Function

  Public ReadOnly Property Config() As XmlElement
    Get
      Return m_xeConfig
    End Get
  End Property

  ''' <summary>
  ''' A new Spots is created on every call, so nothing carries over from the previous document;
  ''' filters are initialised only after the data is loaded.
  ''' </summary>
  Public Sub InitData(ByVal xmlData As XmlElement)
    m_Spots = New Spots(Me)
    m_Spots.InitData(xmlData)
    m_Spots.InitFilters()

    m_xeData = xmlData
  End Sub


  '==================================================
  '
  '       Validation Logic
  '
  '--------------------------------------------------
  Private Sub ValidateLogDoc()
    '------- Собрать ошибки, обнаруженные: -----------
    '------- a) VoxelDB ------------------------------
    ValidateLogDocByVDB(m_xeErrors.SelectNodes("Error[@Processor='VDB' and @Action!='Ignore']"))
    '------- b) Свой код -----------------------------
    ValidateLogDocByOwn(m_xeErrors.SelectNodes("Error[@Processor='Own' and @Action!='Ignore']"))


  End Sub


  ''' <summary>
  ''' Each Error's Action Value picks a slot, which must be 0 to 3 to fit the array, and its Problem
  ''' Value is ORed into that slot. Example: Problems valued 2 and 4, both under an Action valued 1,
  ''' give nCumulFlags(1) = 6.
  ''' </summary>
  Private Sub ValidateLogDocByVDB(ByVal xnlErrors As XmlNodeList)
    If xnlErrors Is Nothing OrElse xnlErrors.Count = 0 Then Exit Sub

    Dim nAct As Integer
    Dim nFlags As Long, nFlag As Long = 0
    Dim nCumulFlags(3) As Long  'Список проблем по действиям
    Dim xe As XmlElement
    Dim xeAct, xeProb As XmlElement

    nCumulFlags(0) = 0
    nCumulFlags(1) = 0
    nCumulFlags(2) = 0
    nCumulFlags(3) = 0

    '-------- Собираем проблемы по действиям
    '---------------------------------------
    For Each xe In xnlErrors
      xeAct = m_xeActions.SelectSingleNode("Action[@Name='" & xe.GetAttribute("Action") & "']")
      xeProb = m_xeProblems.SelectSingleNode("Problem[@Name='" & xe.GetAttribute("Problem") & "']")
      ' This And does not short-circuit, but both operands are simple Nothing tests.
      If Not xeAct Is Nothing And Not xeProb Is Nothing Then
        nAct = CType(xeAct.GetAttribute("Value"), Integer)
        nFlag = CType(xeProb.GetAttribute("Value"), Integer)
        nCumulFlags(nAct) = nCumulFlags(nAct) Or nFlag
      End If
    Next

    '-------- Обнаружены ли проблемы, подлежащие исправлению?
    '----------------------------------------------------------
    nFlags = 0
    ' Slot 0 is left out of this test, so flags gathered only under an Action valued 0 never
    ' trigger validation by themselves. They are still passed along in the array.
    For nAct = 1 To 3
      nFlags = nFlags Or nCumulFlags(nAct)
    Next

    If nFlags = 0 Then Exit Sub

    m_Spots.ValidateLogicalDocument(nCumulFlags, m_xeProblems, m_xeSolutions, m_sProfile)


  End Sub


  Private Sub ValidateLogDocByOwn(ByVal xnlErrors As XmlNodeList)
    If xnlErrors Is Nothing OrElse _
       xnlErrors.Count = 0 Then Exit Sub

    Dim sAction, sProblem As String
    Dim xeError As XmlElement
    ' Problem names not listed in the Select Case are silently skipped.
    For Each xeError In xnlErrors
      sProblem = xeError.GetAttribute("Problem")
      sAction = xeError.GetAttribute("Action")
      Select Case sProblem
        Case "IncompleteRepresentation"
          Spots.ProcessIncompleteRepresentation(sAction, m_xeStdLayers)
        Case "OrphanedSpots"
          Spots.ProcessOrphanedSpots(sAction)
      End Select
    Next
  End Sub
  '==================================================

  ' Сравнить старую и новую версии задания
  '
  Public Sub Compare(ByVal theOther As Spots, ByVal results As ArrayList)
    ' The comparison runs from the other Spots, with this node's current Spots as the argument,
    ' and fills results.
    theOther.Compare(m_Spots, results)
  End Sub

End Class

''' <summary>
''' No explicit values are given, so the members number 0 to 4 in declaration order.
''' </summary>
Public Enum MessageId
  IncompleteSpots       'Неполностью 3-х мерно пространственно представленная спецификация
  MissedSpots           'Обнаружена спецификация, которая выходит за пределы КТ и потому не существует на данном слое. Попробуйте использовать другие слои.
  OrphanedSpots         'Обнаружена спецификация-сирота. Ее привязки к лазерограмме необходимо изменить или удалить сироту.
  GeometryProblem       'Проблема с 2D-геометрией слоя (gid - уникальный идентификатор ошибки): 
  SvgFormatError        'Непредусмотренный формат изменений в 2D-геометрии слоя. Обратитесь, пожалуйста, к разработчику.
End Enum
