' Stand-in for the interop assembly of Windows' Internet Explorer engine, which is not to be had
' here: it declares only the interfaces and members that frmMsgBox reads. No HTML engine stands
' behind them.

Public Interface IHTMLElement
End Interface

Public Interface IHTMLElement2
    ReadOnly Property scrollWidth As Integer
    ReadOnly Property scrollHeight As Integer
End Interface

Public Interface IHTMLDocument2
    ReadOnly Property body As IHTMLElement
End Interface

Public Interface IHTMLDocument3
    ReadOnly Property documentElement As IHTMLElement
End Interface
