''' <summary>
''' Holds control tables as public fixed-size string arrays plus their layout constants, with no
''' methods, so any code in the program can read or change them. Per-channel arrays are bounded by
''' GC_ALLCH_MAX and paired with a per-channel length and sometimes a default string. Page-based
''' arrays are bounded by their own PAGECNT constants, with per-page channel counts and lengths.
''' </summary>
Module ModVelmeLinCONTROL

    Public Const GC_ALLCH_MAX As Integer = 99
    ''' <summary>
    ''' GC_ALLCH_MAX is an inclusive bound, so this array and the other per-channel arrays have 100
    ''' elements, indexes 0 through 99, each Nothing until assigned.
    ''' </summary>
    Public G_KOKISet(GC_ALLCH_MAX) As String
    Public Const GC_KOKISET_LENPERCH As Integer = 36
    Public Const GC_KOKISET_LENPERCH_CORE As Integer = 34
    Public Const GC_KOKISET_LENPERCH_PLUSONE As Integer = 37
    Public Const GC_KOKISet_DEFAULT As String = "0090054001800015001500100003000000000"

    ''' <summary>
    ''' Declared before GC_JUNJOCTL_PAGECNT, which module constants allow; a bound of 10 gives 11
    ''' elements, and the other page arrays follow the same pattern with their own counts.
    ''' </summary>
    Public G_JUNJOCTL(GC_JUNJOCTL_PAGECNT) As String
    Public Const GC_JUNJOCTL_PAGECNT As Integer = 10
    Public Const GC_JUNJOCTL_NUMCHPERPAGE As Integer = 8
    Public Const GC_JUNJOCTL_DANKAILEN As Integer = 48

    Public G_KUUCHOUKICTL(GC_KUUCHOUKICTL_PAGECNT) As String
    Public Const GC_KUUCHOUKICTL_PAGECNT As Integer = 10
    Public Const GC_KUUCHOUKICTL_NUMCHPERPAGE As Integer = 8
    Public Const GC_KUUCHOUKICTL_LENPERPAGE As Integer = 8

    Public G_KISETUTAI(GC_ALLCH_MAX) As String
    Public Const GC_KISETUTAI_LENPERCH As Integer = 32
    Public Const GC_KISETUTAI_DEFAULT As String = "01010331040106300701093010011231"

    Public G_KISETUJIKANTAI(GC_ALLCH_MAX) As String
    Public Const GC_KISETUJIKANTAI_LENPERCH As Integer = 128
    Public Const GC_KISETUJIKANTAI_DEFAULT As String = "00002359000023590000235900002359000023590000235900002359000023590000235900002359000023590000235900002359000023590000235900002359"

    Public G_KISETUBETUCTL(GC_ALLCH_MAX) As String
    Public Const GC_KISETUBETUCTL_LENPERCH As Integer = 64
    Public Const GC_KISETUBETUCTL_DEFAULT As String = "0000000000000000000000000000000000000000000000000000000000000000"

    Public G_KEIHOUCTL(GC_KEIHOUCTL_PAGECNT) As String
    Public Const GC_KEIHOUCTL_PAGECNT As Integer = 12
    Public Const GC_KEIHOUCTL_NUMCHPERPAGE As Integer = 8
    Public Const GC_KEIHOUCTL_LENPERPAGE As Integer = 24

    Public G_KEIHOUCTLPERCENT(GC_KEIHOUCTLPERCENT_PAGECNT) As String
    Public Const GC_KEIHOUCTLPERCENT_PAGECNT As Integer = 12
    Public Const GC_KEIHOUCTLPERCENT_NUMCHPERPAGE As Integer = 8
    Public Const GC_KEIHOUCTLPERCENT_LENPERPAGE As Integer = 64

    Public G_YOUBICTLEXE(GC_ALLCH_MAX) As String
    Public Const GC_YOUBICTLEXE_NUMPERCH As Integer = 7

    Public G_YOUBICTLDATA(GC_YOUBICTLDATA_PAGECNT) As String
    Public Const GC_YOUBICTLDATA_PAGECNT As Integer = 12
    Public Const GC_YOUBICTLDATA_NUMCHPERPAGE As Integer = 8
    Public Const GC_YOUBICTLDATA_CTLPERPAGE As Integer = 24
    Public Const GC_YOUBICTLDATA_LENPERPAGE As Integer = 48

    ''' <summary>
    ''' These values start at 0; nothing in this module assigns or checks them.
    ''' </summary>
    Public G_CHUUIKW As Double = 0
    Public G_KEIKAIKW As Double = 0
    Public G_GENKAIKW As Double = 0
    Public G_CHUUIEXEMM As Integer = 0
    Public G_KEIKAIEXEMM As Integer = 0
    Public G_GENKAISTOPMM As Integer = 0
    Public G_KEIHOUENDMM As Integer = 0

End Module
