' Adds a single button field to the MailManager form.
Partial Public Class MailManager
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' WithEvents lets methods subscribe to its events through Handles clauses.
    ''' </summary>
    Private WithEvents User_Delete As System.Windows.Forms.Button
End Class
