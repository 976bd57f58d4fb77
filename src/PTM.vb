''' <summary>
''' Names the "PTM" table and its columns as shared read-only strings, each equal to its field name
''' and read through the type without an instance.
''' </summary>
Public Structure PTM
    Public Shared ReadOnly tableName As String = "PTM"
    Public Shared ReadOnly sOrgaID As String = "sOrgaID"
    Public Shared ReadOnly lID As String = "lID"
    Public Shared ReadOnly iSide As String = "iSide"
    Public Shared ReadOnly lIDSeisaku As String = "lIDSeisaku"
    Public Shared ReadOnly lDefNumChgMode As String = "lDefNumChgMode"
    Public Shared ReadOnly lSort As String = "lSort"
    ''' <summary>
    ''' T holds "T" and F holds "F", the same single letters as their names.
    ''' </summary>
    Public Shared ReadOnly T As String = "T"
    Public Shared ReadOnly F As String = "F"
    Public Shared ReadOnly iKoyu As String = "iKoyu"
    ''' <summary>
    ''' iSentaku1 to iSentaku4 each have a partner from iSentaku1Search to iSentaku4Search. Adding
    ''' "Search" to the value of iSentaku2 gives "iSentaku2Search", which is the value of the
    ''' matching field.
    ''' </summary>
    Public Shared ReadOnly iSentaku1 As String = "iSentaku1"
    Public Shared ReadOnly iSentaku2 As String = "iSentaku2"
    Public Shared ReadOnly iSentaku3 As String = "iSentaku3"
    Public Shared ReadOnly iSentaku4 As String = "iSentaku4"
    Public Shared ReadOnly dUpdate As String = "dUpdate"
    Public Shared ReadOnly lPatternType As String = "lPatternType"
    Public Shared ReadOnly sHinmeiCode As String = "sHinmeiCode"
    Public Shared ReadOnly lColor As String = "lColor"
    Public Shared ReadOnly lLanguage As String = "lLanguage"
    Public Shared ReadOnly sDisableCol As String = "sDisableCol"
    Public Shared ReadOnly sNeedCol As String = "sNeedCol"
    Public Shared ReadOnly lPatternMDRT As String = "lPatternMDRT"
    ''' <summary>
    ''' lW500 and lW500ShikakuMax begin with the same text but name separate columns.
    ''' </summary>
    Public Shared ReadOnly lW500 As String = "lW500"
    Public Shared ReadOnly lW500ShikakuMax As String = "lW500ShikakuMax"
    Public Shared ReadOnly sPtnBunrui As String = "sPtnBunrui"
    ''' <summary>
    ''' The QR columns form four families numbered 1 to 3: sQR, sQRColumn, sQRMemo and sQRColor. For
    ''' index 2 the names are "sQR2", "sQRColumn2", "sQRMemo2" and "sQRColor2", and no family has a
    ''' member without a digit.
    ''' </summary>
    Public Shared ReadOnly sQR1 As String = "sQR1"
    Public Shared ReadOnly sQR2 As String = "sQR2"
    Public Shared ReadOnly sQR3 As String = "sQR3"
    Public Shared ReadOnly sQRColumn1 As String = "sQRColumn1"
    Public Shared ReadOnly sQRColumn2 As String = "sQRColumn2"
    Public Shared ReadOnly sQRColumn3 As String = "sQRColumn3"
    Public Shared ReadOnly sQRMemo1 As String = "sQRMemo1"
    Public Shared ReadOnly sQRMemo2 As String = "sQRMemo2"
    Public Shared ReadOnly sQRMemo3 As String = "sQRMemo3"
    Public Shared ReadOnly sQRColor1 As String = "sQRColor1"
    Public Shared ReadOnly sQRColor2 As String = "sQRColor2"
    Public Shared ReadOnly sQRColor3 As String = "sQRColor3"
    Public Shared ReadOnly iSentaku1Search As String = "iSentaku1Search"
    Public Shared ReadOnly iSentaku2Search As String = "iSentaku2Search"
    Public Shared ReadOnly iSentaku3Search As String = "iSentaku3Search"
    Public Shared ReadOnly iSentaku4Search As String = "iSentaku4Search"
    ''' <summary>
    ''' This has the same text as OGM.iTokureiShinsei.
    ''' </summary>
    Public Shared ReadOnly iTokureiShinsei As String = "iTokureiShinsei"
End Structure
