Module Funzioni

    'CONTATORI DI STAMPA USATI DAI DOCUMENTI: PAGINA IN CORSO, PRIMA E ULTIMA RIGA DELLA PAGINA, RIGHE GIA STAMPATE
    Public NumPagParziale As Integer = 1
    Public STARTC As Integer
    Public ENDC As Integer
    Public RIGHEfatte As Integer

End Module
