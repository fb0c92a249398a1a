''' <summary>
''' ライセンス管理画面。frmMain.frmLic が保持し、frmMain を閉じるときに一緒に閉じる。
''' </summary>
Public Class frmLicMng
    Inherits Form
End Class
