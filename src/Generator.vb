' Creates this Inventor add-in's weld button definitions and puts the main weld button on the
' drawing annotation panel. Activate calls CreateCommands first, because that is where oWeldButton
' is assigned, and only then adds the button to the panel. Clicking the button raises OnExecute,
' which starts weld-point insertion only when the active document is a drawing. Activate also sets
' the shared PathFolderDLL to the add-in's folder. Deactivate deletes the weld button definition
' and drops these references.
Imports Inventor
Imports System.Runtime.InteropServices

<ComClass(Generator.ClassId)> _
Public Class Generator
    Implements Inventor.ApplicationAddInServer

#Region " COM Registration "

    ''' <summary>
    ''' The same GUID, wrapped in braces, is passed as the client id of every button definition in
    ''' CreateCommands, which ties those commands to this add-in class.
    ''' </summary>
    Public Const ClassId As String = "CFE82149-65C5-4B23-B837-BAC3A4000AC1"


#End Region


    Public oApp As Inventor.Application
    Public oEdit As Inventor.ButtonDefinition
    Public clsEditMenu As New clsMenuEdit
    ''' <summary>
    ''' WithEvents lets oWeldButton_OnExecute handle this definition's OnExecute. The field is
    ''' filled in CreateCommands and deleted in Deactivate.
    ''' </summary>
    Private WithEvents oWeldButton As Inventor.ButtonDefinition

    Public Sub Activate(ByVal AddInSiteObject As Inventor.ApplicationAddInSite, ByVal FirstTime As Boolean) Implements Inventor.ApplicationAddInServer.Activate
        oApp = AddInSiteObject.Application

        CreateCommands()


        Dim ec As CommandBar

        ec = oApp.UserInterfaceManager.CommandBars("DLxDrawingAnnotationPanelCmdBar")

        ' Reading InternalName only checks whether a control named WeldButton is already on the
        ' bar. If it is missing, the lookup throws, and only then is the button added, so repeated
        ' activations do not stack duplicate controls.
        Try
            Dim sCode As String
            sCode = ec.Controls("WeldButton").InternalName
        Catch ex As Exception
            ec.Controls.AddButton(oWeldButton, 0)
        End Try


        ' ОПРЕДЕЛЯЕМ ПУТЬ К ФАЙЛУ
        PathFolderDLL = GetPathFolder(Reflection.Assembly.GetExecutingAssembly.Location)

    End Sub

    Public Sub Deactivate() Implements Inventor.ApplicationAddInServer.Deactivate
        ' This method is called by Inventor when the AddIn is unloaded.
        ' The AddIn will be unloaded either manually by the user or
        ' when the Inventor session is terminated.

        ' DLL RELEASE
        oApp = Nothing

        ' RELEASE UI COMPONENTS
        oWeldButton.Delete()
        oWeldButton = Nothing
        clsEditMenu = Nothing

        ' RELEASE OTHER RESOURCES
        PathFolderDLL = Nothing
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub

    ReadOnly Property Automation() As Object Implements Inventor.ApplicationAddInServer.Automation
        ' This property is provided to allow the AddIn to expose an API
        ' of its own to other programs. Typically, this  would be done by
        ' implementing the AddIn's API interface in a class and returning
        ' that class object through this property.

        Get
            Return Nothing
        End Get
    End Property

    Public Sub ExecuteCommand(ByVal CommandID As Integer) Implements Inventor.ApplicationAddInServer.ExecuteCommand
        ' Note:this method is now obsolete, you should use the 
        ' ControlDefinition functionality for implementing commands.
    End Sub

    Private Sub CreateCommands()

        ' With On Error Resume Next, an AddButtonDefinition call that fails is skipped and its
        ' variable stays Nothing. The remaining definitions are still attempted.
        On Error Resume Next

        Dim oCtrlDef As Inventor.ControlDefinitions
        oCtrlDef = oApp.CommandManager.ControlDefinitions

        Dim iPicture As stdole.IPictureDisp
        Dim iPictureLarge As stdole.IPictureDisp
        Dim smImage As System.Drawing.Image
        Dim sfImage As System.Drawing.Image
        Dim sPath As String = GetPathFolder(Reflection.Assembly.GetExecutingAssembly.Location)

        ' These definitions live only in locals, so after this method they can be reached only by
        ' internal name through ControlDefinitions. This local oEdit also hides the class field of
        ' the same name.
        Dim oBack As Inventor.ButtonDefinition
        Dim oEdit As Inventor.ButtonDefinition
        Dim oOk As Inventor.ButtonDefinition
        Dim oCancel As Inventor.ButtonDefinition
        Dim oEditWeldRedefy As Inventor.ButtonDefinition

        Dim oEditExistSymbol As Inventor.ButtonDefinition
        Dim oEditOriginView As Inventor.ButtonDefinition
        Dim oReverseArrow As Inventor.ButtonDefinition
        Dim oReverseLine As Inventor.ButtonDefinition


        ' The arguments are display name, internal name, classification, client id, description
        ' and tooltip. All of these helper commands are classified as shape-edit commands, unlike
        ' the main weld button.
        oReverseLine = oCtrlDef.AddButtonDefinition( _
        "<<Реверс текста>>", _
        "WeldReverseLine", _
        Inventor.CommandTypesEnum.kShapeEditCmdType, _
        "{CFE82149-65C5-4B23-B837-BAC3A4000AC1}", _
        "Команда для смены направления полки", _
        "")

        oReverseArrow = oCtrlDef.AddButtonDefinition( _
        "<<Реверс стрелки>>", _
        "WeldReverseArrow", _
        Inventor.CommandTypesEnum.kShapeEditCmdType, _
        "{CFE82149-65C5-4B23-B837-BAC3A4000AC1}", _
        "Команда для смены направления стрелки", _
        "")

        oBack = oCtrlDef.AddButtonDefinition( _
        "Назад", _
        "WeldBack", _
        Inventor.CommandTypesEnum.kShapeEditCmdType, _
        "{CFE82149-65C5-4B23-B837-BAC3A4000AC1}", _
        "Команда отмены последнего клика", _
        "")

        oEdit = oCtrlDef.AddButtonDefinition( _
        "Редак.текст", _
        "WeldEdit", _
        Inventor.CommandTypesEnum.kShapeEditCmdType, _
        "{CFE82149-65C5-4B23-B837-BAC3A4000AC1}", _
        "Редактирование текста на полке", _
        "")

        oOk = oCtrlDef.AddButtonDefinition( _
        "Ок", _
        "WeldOk", _
        Inventor.CommandTypesEnum.kShapeEditCmdType, _
        "{CFE82149-65C5-4B23-B837-BAC3A4000AC1}", _
        "Выполнить отрисовку", _
        "")

        oCancel = oCtrlDef.AddButtonDefinition( _
        "Отмена", _
        "WeldCancel", _
        Inventor.CommandTypesEnum.kShapeEditCmdType, _
        "{CFE82149-65C5-4B23-B837-BAC3A4000AC1}", _
        "Выполнить отрисовку", _
        "")


        oEditWeldRedefy = oCtrlDef.AddButtonDefinition( _
        "Сделать копию", _
        "EditWeldRedefy", _
        Inventor.CommandTypesEnum.kShapeEditCmdType, _
        "{CFE82149-65C5-4B23-B837-BAC3A4000AC1}", _
        "Редактирование: выполнить отрисовку заново", _
        "")

        oEditExistSymbol = oCtrlDef.AddButtonDefinition( _
        "Редактировать сварку", _
        "EditExistSymbol", _
        Inventor.CommandTypesEnum.kShapeEditCmdType, _
        "{CFE82149-65C5-4B23-B837-BAC3A4000AC1}", _
        "Редактирование сварного символа", _
        "")

        oEditOriginView = oCtrlDef.AddButtonDefinition( _
        "Первоначально", _
        "EditOriginView", _
        Inventor.CommandTypesEnum.kShapeEditCmdType, _
        "{CFE82149-65C5-4B23-B837-BAC3A4000AC1}", _
        "Приведение к первоначальному виду", _
        "")

        ' === add a user button ===

        smImage = New System.Drawing.Bitmap(sPath & "WeldSymbol.bmp")
        sfImage = New System.Drawing.Bitmap(sPath & "WeldSymbol.bmp")

        ' Both icon sizes come from the same bitmap in the add-in folder. Each Image is turned
        ' into the COM IPictureDisp that AddButtonDefinition accepts and is disposed once
        ' converted.
        iPicture = ImageToPictureConverter.Convert(smImage)
        iPictureLarge = ImageToPictureConverter.Convert(sfImage)
        smImage.Dispose()
        sfImage.Dispose()

        ' Only this definition gets icons and the non-shape-edit classification. Assigning it to
        ' the WithEvents field connects its clicks to oWeldButton_OnExecute, and Activate then
        ' places it on the panel.
        oWeldButton = oCtrlDef.AddButtonDefinition("Сварка ЕСКД", "WeldButton", _
                                                   Inventor.CommandTypesEnum.kNonShapeEditCmdType, _
                                                   "{CFE82149-65C5-4B23-B837-BAC3A4000AC1}", _
                                                   "", "", iPicture, iPictureLarge)

        Resume Next

    End Sub


    Private Sub oWeldButton_OnExecute(ByVal Context As Inventor.NameValueMap) Handles oWeldButton.OnExecute

        On Error Resume Next

        ' Weld insertion runs only for drawings, and any other document type gets a message
        ' instead. A new clsInsertWeldPoint is made for each click and released afterwards, so no
        ' instance is reused between clicks.
        If oApp.ActiveDocument.DocumentType = Inventor.DocumentTypeEnum.kDrawingDocumentObject Then
            Dim InsertWeldPoint As New clsInsertWeldPoint
            InsertWeldPoint.InsertWeldPoint()
            InsertWeldPoint = Nothing
        Else
            MsgBox("Эта команда предназначена для черетежей.")
        End If

        Resume Next

    End Sub


    ''' <summary>
    ''' Derives from AxHost only to reach its protected shared GetIPictureDispFromPicture. The
    ''' private constructor means no instance is ever made, and the class is used only through
    ''' Convert.
    ''' </summary>
    Public NotInheritable Class ImageToPictureConverter
        Inherits System.Windows.Forms.AxHost

        Private Sub New()
            MyBase.New(Nothing)
        End Sub

        Public Shared Function Convert(ByVal image As System.Drawing.Image) As stdole.IPictureDisp
            Dim Picture As stdole.IPictureDisp = System.Windows.Forms.AxHost.GetIPictureDispFromPicture(image)
            Return Picture
        End Function

    End Class


End Class
