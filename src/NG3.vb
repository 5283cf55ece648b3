''' <summary>
''' Register numbers for the device frames. Nome (48) is the first register GetDesc reads, and DRW
''' (201) is the register GetMemDump writes the page number into.
''' </summary>
Public Class NG3

    ''' <summary>
    ''' Each register number is a Public Const Int32, so its value is compiled into calling code as
    ''' a literal, and changing one means rebuilding every assembly that uses it.
    ''' </summary>
    Public Const Opt As Int32 = 1
    Public Const FSV As Int32 = 2
    Public Const FSA As Int32 = 3
    Public Const FSAH As Int32 = 5
    Public Const FSVIN As Int32 = 21
    ''' <summary>
    ''' The output and supply readings use numbers from 132 upward, apart from the 1 to 27 range
    ''' used by the Set_ and Soglia_ registers.
    ''' </summary>
    Public Const VoltOut As Int32 = 135
    Public Const AmpereOut As Int32 = 136
    Public Const VoltAlimentazione As Int32 = 132
    Public Const Set_Volt As Int32 = 8
    Public Const Set_Amp As Int32 = 9
    Public Const Set_Start As Int32 = 10
    Public Const Set_Stop As Int32 = 11
    Public Const Set_ModCarica As Int32 = 12
    Public Const Bat_Low As Int32 = 13
    Public Const Tempo_Autociclo As Int32 = 15
    Public Const Soglia_Alimentazione As Int32 = 18
    Public Const Soglia_Sovccarico As Int32 = 19
    Public Const Soglia_Ventola As Int32 = 22
    Public Const ID As Int32 = 25
    Public Const OPT2 As Int32 = 26
    Public Const Timeout_Ventola As Int32 = 27
    Public Const Stato_Pulsanti As Int32 = 137
    Public Const Timer_Ore As Int32 = 138
    Public Const Timer_Min As Int32 = 139
    Public Const Timer_Sec As Int32 = 140
    Public Const AH As Int32 = 141
    Public Const Stato_Caricabatterie As Int32 = 144
    ''' <summary>
    ''' Declaration order does not follow register order: Capacita_Stimata (143) comes after
    ''' Stato_Caricabatterie (144).
    ''' </summary>
    Public Const Capacita_Stimata As Int32 = 143
    Public Const Errori As Int32 = 164
    Public Const BaseBarra As Int32 = 32
    Public Const Bpa As Int32 = 192
    Public Const Nome As Int32 = 48
    ''' <summary>
    ''' Versione_MSB (30) is numbered one below Versione_LSB (31).
    ''' </summary>
    Public Const Versione_LSB As Int32 = 31
    Public Const Versione_MSB As Int32 = 30
    Public Const DRW As Int32 = 201

End Class
