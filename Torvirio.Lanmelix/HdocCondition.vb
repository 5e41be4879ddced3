Option Strict Off
Option Explicit On

''' <summary>
''' Plain holder for one search condition; nothing here checks the field, the mode or the value.
''' </summary>
Public Class HdocCondition

   Private sObjectField As String
   ''' <summary>
   ''' Any integer is taken as the match mode; no range is enforced in this class.
   ''' </summary>
   Private iMatch As Integer
   Private sValueToFind As String

   ''' <summary>
   ''' Hodnota ktera se hleda
   ''' </summary>
   Public Property ValueToFind() As String
      Get
         Return sValueToFind
      End Get
      Set(ByVal Value As String)
         sValueToFind = Value
      End Set
   End Property

   ''' <summary>
   ''' Typ hledani
   ''' </summary>
   Public Property MatchMode() As Integer
      Get
         Return iMatch
      End Get
      Set(ByVal Value As Integer)
         iMatch = Value
      End Set
   End Property

   ''' <summary>
   ''' Pole na ktere se dana expreze vztahuje
   ''' </summary>
   Public Property ObjectField() As String
      Get
         Return sObjectField
      End Get
      Set(ByVal Value As String)
         sObjectField = Value
      End Set
   End Property

   ''' <summary>
   ''' Konstruktor s prazdnymi vlastnostmi
   ''' </summary>
   Sub New()
   End Sub

   ''' <summary>
   ''' Constructor powala na objectField
   ''' </summary>
   ''' <param name="objectField">Field na kterem pujdeme hledat</param>
   ''' <param name="match">Match mode</param>
   ''' <param name="valueToFind">Hodnota ktera se hleda</param>
   Sub New(ByVal objectField As String, _
           ByVal match As Integer, _
           ByVal valueToFind As String)

      ' Arguments are stored as given, Nothing included; the parameterless constructor leaves both
      ' strings Nothing and the mode at 0.
      sObjectField = objectField
      iMatch = match
      sValueToFind = valueToFind
   End Sub

End Class
