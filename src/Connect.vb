' Serves as the COM add-in entry point that Outlook calls through IDTExtensibility2, passing the
' work on to one OutAddIn created together with this class. On connection it reads the add-in's
' ProgID and stops if Outlook has no explorer or inspector open. Otherwise it publishes itself as
' the COMAddIn's Object and starts the OutAddIn with the application and the ProgID. On
' disconnection it deletes the toolbar button tagged "chosesys" when the user unloaded the add-in,
' then stops the OutAddIn. GetAddin hands out that same OutAddIn.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports Extensibility
Imports Microsoft.VisualBasic

<GuidAttribute("AEBC89B2-0D36-408C-9601-9F1A3643B83C"), ProgIdAttribute("TorreVia.Connect")> _
Public Class Connect
    Implements Extensibility.IDTExtensibility2


    Private applicationObject As Object
    Private addInInstance As Object

    ''' <summary>
    ''' Created when Connect is constructed, before OnConnection runs, and kept for the whole time
    ''' the add-in is loaded.
    ''' </summary>
    Private m_BaseClass As OutAddIn = New OutAddIn

    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

    End Sub
    
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub
    
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

    End Sub

    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        Dim sysButton As CommandBarButton
        Dim stdCommandBar As CommandBar, cmdBars As CommandBars
        Try
            ' A SystemException thrown from these steps jumps to the empty catch, so UnInitHandler
            ' runs only when the button removal succeeds or is not attempted.
            If RemoveMode = Extensibility.ext_DisconnectMode.ext_dm_UserClosed Then

                cmdBars = CType(applicationObject, Microsoft.Office.Interop.Outlook.Application).ActiveExplorer().CommandBars
                stdCommandBar = cmdBars.Item("Standard")
                ' The button is found by its tag on the "Standard" command bar of the active
                ' explorer.
                sysButton = stdCommandBar.FindControl(, , "chosesys")
                sysButton.Delete()

            End If


            m_BaseClass.UnInitHandler()

        Catch objErr As SystemException


        End Try

    End Sub
        
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        Dim outApp As Microsoft.Office.Interop.Outlook.Application
        applicationObject = application
        addInInstance = addInInst
        Try
            'FIRST SECTION GETS THE ADD-IN'S ProgID NAME
            Dim objProgId As Object
            Dim t As Type
            t = addInInst.GetType
            ' addInInst is typed Object, so ProgID is read by late binding, as an instance member.
            ' The value is needed as the key into COMAddIns.
            objProgId = t.InvokeMember("ProgID", System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.GetField Or System.Reflection.BindingFlags.GetProperty, Nothing, addInInst, Nothing)
            Dim strAddinProgId As String
            strAddinProgId = CType(objProgId, String)
            outApp = CType(application, Microsoft.Office.Interop.Outlook.Application)

            'Outlook is not running, so do not load otherwise it will open
            If outApp.Explorers.Count = 0 And outApp.Inspectors.Count = 0 Then Exit Sub

            'Outlook is running other method
            outApp.COMAddIns.Item(strAddinProgId.ToString).Object = Me
        

            ' This is reached only after the explorer/inspector check passes and the COMAddIn
            ' Object is set; an early exit leaves the OutAddIn uninitialised.
            m_BaseClass.InitHandler(outApp, strAddinProgId)


        Catch ex As SystemException
            MsgBox("OnConnection - " & Err.Description)
        End Try
    End Sub

    

   
    Public Function GetAddin() As OutAddIn
        Try
            ' This is the instance that InitHandler was called on, or an uninitialised one if
            ' OnConnection exited early.
            GetAddin = m_BaseClass
        Catch ex As System.Exception
            MsgBox("GetAddin - " & Err.Description)
            Exit Function
        End Try
    End Function


End Class
