Module GRAPH
    Public Const Xzm = 2 : Public Const Ymg = 30 : 'UH-down Channel Histagrm
    Public Const Ytk = 50 : Public Const Ymk = 10 : 'Gate/VetoDelay Profile
    Public Const Yhi = 500 : Public Const Yzm = 100 'Waveform Display
    Public Xmg As Integer = 48 : Public Xtk As Integer = 8 * 15 : Public Xmk As Integer = 8 'GD5430Mode
    ''' <summary>
    ''' Xwd is set once at startup as Xtk * Xmk (120 * 8 = 960); later changes to Xtk or Xmk leave
    ''' it unchanged.
    ''' </summary>
    Public Xwd As Integer = Xtk * Xmk : Public Xdv As Integer = 1 : Public gan() As Double = {1, 0.2} : Public ofs() As Integer = {0, 0}
    Public Red, Blu As Integer : Public TOFL, TOLU, TCUR, TOHL, CBUF, HBUF, LBUF, PCTM, TCOR, TOLL As UInt32 : Public lsiz, lint As UInt32
    Public HEAD As Short
End Module
