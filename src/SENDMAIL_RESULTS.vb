''' <summary>
''' Outcomes of a mail send: connection failure, send failure, success.
''' </summary>
Enum SENDMAIL_RESULTS
    FAILED_CONNECT = 0
    FAILED_SENDMAIL = 1
    SUCCESS = 2
End Enum
