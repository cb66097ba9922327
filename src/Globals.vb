''' <summary>
''' The add-in's globals, as the host's generated code keeps them: the running add-in and the
''' factory that the host hands it.
''' </summary>
Friend NotInheritable Class Globals
    Friend Shared ThisAddIn As ThisAddIn
    Friend Shared Factory As Microsoft.Office.Tools.Excel.ApplicationFactory
End Class
