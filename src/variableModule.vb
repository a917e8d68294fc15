''' <summary>
''' Module-wide state shared by the search dialog and the rest of the program: dimensions, the DEL
''' list of kept terms, factor names and signs, and the best search result held in cAIC and the cOPT
''' variables.
''' </summary>
Module variableModule

    Public JMAX As Integer
    Public MMAX As Integer
    Public dimN As Integer
    Public redimN As Integer
    Public Ndel As Integer
    Public Totaldata As Integer

    Public RankData(,) As Integer
    Public TermData() As Double
    Public XiData(,) As Double
    ''' <summary>
    ''' The search fills this list from index 1, so element 0 is never set by it.
    ''' </summary>
    Public DEL() As Integer
    Public MinX() As Double
    Public MaxX() As Double

    Public MaxZ As Double
    Public Reuse(,) As Boolean

    '因子名、符号
    Public FactorName() As String
    Public Sign() As String

    Public bl出力条件 As Boolean
    Public bl符号条件 As Boolean
    Public bl因子選択 As Boolean     '応答曲面をつくる
    Public blCulmethod As Boolean    '累積法かどうか

    '応答曲面の計算において用いられる変数
    Public outputX() As Double
    Public outputZ As Double
    Public NTerm As Integer


    '最適探索関数にて用いられる変数
    Public cOPTBETA(,) As Double
    Public cOPTOBJ As Double
    Public cOPTTV(,) As Double
    Public cAIC As Double


End Module
