''' <summary>
''' The button a user pressed on the toolbars of this part (btnbf, btnbg, btnbatch, btnhandleb,
''' btnhandleh, btnhandler) and the pages that read their btnid/prebtnid. The shared values keep the
''' numbers of Belneren.Web.iButtonID.
''' </summary>
Public Enum ButtionID
    None = 0
    Query = 1
    Save = 2
    Run = 3
    ConfirmDel = 4
    FirstPage = 5
    PreviousPage = 6
    NextPage = 7
    LastPage = 8
    Print = 11
    Delete = 15 '按下刪除(確認之前)
    Browse = 16 '瀏覽
    Email = 17 '郵寄
    Fax = 18 '傳真
End Enum
