Imports System.Threading
Imports System.Globalization
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Module Main

    ''' <summary>
    ''' Report session number taken from a "SESSIONID=n" argument. It stays 0 when no such argument
    ''' is given, and then loadSessionVariables reads nothing and PerformReport receives 0.
    ''' </summary>
    Dim sessionId As Integer = 0
    Dim RepId As Integer = 0
    Private Const ModuleName As String = "REPORTE."
    ''' <summary>
    ''' The ten filter values go to PerformReport in this order. They are set from argument
    ''' positions 3 to 12, and a non-empty session variable of the same number replaces them. Any
    ''' value still unset is passed as Nothing.
    ''' </summary>
    Private filterResponse01 As String = Nothing
    Private filterResponse02 As String = Nothing
    Private filterResponse03 As String = Nothing
    Private filterResponse04 As String = Nothing
    Private filterResponse05 As String = Nothing
    Private filterResponse06 As String = Nothing
    Private filterResponse07 As String = Nothing
    Private filterResponse08 As String = Nothing
    Private filterResponse09 As String = Nothing
    Private filterResponse10 As String = Nothing
    Private startProcess As String = ""

    Public gConfig As New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99("Lorvavex")
    Public IDReporte As Integer, _Num_Doc As Integer, XMLBase As Boolean, Num_doc As Integer, Parametros() As String
    Public daConfig As CLS_DATA
    Public QueryGeneral As String

    Public Sub Main(ByVal Args() As String)
        Dim FiltersColl As ArrayList, Args2(0) As String
        ' Fixes the thread culture before any parsing, so numeric text such as "1.5" is read with
        ' en-US rules whatever the machine's regional settings are.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

        ' Read must run first, because the three assignments below copy connection strings that it
        ' loads.
        gConfig.Read()
        'asignar a los nuevos campos'
        gConfig.CONN_STRING_BOOK = gConfig.SystemConnectionString
        gConfig.CONN_STRING_PASS = gConfig.PassConnectionString
        gConfig.CONN_STRING_SIST = gConfig.EstuderConnectionString

        LORVAVEX.PROCNASA.GLOBAL.CONFIG = gConfig
        LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = gConfig.CONN_STRING_PASS
        ' The SIST connection string of the global configuration is set to the book connection
        ' string here, not to the Estuder one.
        LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = gConfig.CONN_STRING_BOOK
        LORVAVEX.PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = "REPORTEX"

        daConfig = New CLS_DATA(gConfig.CONN_STRING_BOOK)
        ' The condition 1 > 2 is always false. The adapter is therefore prepared against dbMAESTRA
        ' without loading any rows.
        daConfig.SetDataAdapter_("SELECT TAB_ENC FROM dbMAESTRA WHERE 1 > 2")

        If Args.Length > 0 AndAlso Args(0) IsNot Nothing Then
            ' Copies every argument except the SESSIONID token into Args2 and keeps their order.
            ' Example: {"usr","pwd","SESSIONID=7","15"} gives sessionId 7 and Args2
            ' {"usr","pwd","15"}. The first inner loop copies the items before the token, and the
            ' second shifts the items after it down by one. A value after "=" that is not numeric
            ' throws on conversion.
            For i = 1 To Args.Length
                If Args(i - 1).StartsWith("SESSIONID=") Then
                    sessionId = Args(i - 1).Split("="c)(1)
                    For z = 1 To i - 1
                        ReDim Preserve Args2(z - 1)
                        Args2(z - 1) = Args(z - 1)
                    Next

                    For z = i + 1 To Args.Length
                        ReDim Preserve Args2(z - 2)
                        Args2(z - 2) = Args(z - 1)
                    Next
                End If
            Next

            ' With no positive session number nothing was removed, so Args2 becomes a full copy of
            ' Args.
            If sessionId <= 0 Then
                For i = 1 To Args.Length
                    ReDim Preserve Args2(i - 1)
                    Args2(i - 1) = Args(i - 1)
                Next
            End If


            ' Default value. It changes only if the multi-value branch of ParseParametros runs and
            ' resets it.
            XMLBase = True
            ' With three or more arguments, the first two are a login and password checked through
            ' CLS_USUARIO, and an unknown user ends Main. With fewer arguments, the fixed login
            ' "LORVAVEX" is loaded instead.
            If Args2.Length > 2 Then '****Si ejecutan desde iReport****
                If LORVAVEX.PROCNASA.Classes.CLS_USUARIO.ExistUsuario_(Args2(0), Args2(1)) Then
                    If LORVAVEX.PROCNASA.Classes.CLS_USUARIO.ExistUsuario_(Args2(0), Args2(1)) Then
                        ModConfig.gUsuario = LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(Args2(0))
                    Else
                        MessageBox.Show("No existe el usuario", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    MessageBox.Show("El usuario no existe")
                    Exit Sub
                End If
            Else
                ModConfig.gUsuario = LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_("LORVAVEX")
            End If
            ' Publishes the user to the global module so library code that reads GLOBAL.gUsuario
            ' sees the same user.
            LORVAVEX.PROCNASA.GLOBAL.gUsuario = ModConfig.gUsuario

            ' Exactly three arguments means the third is one combined string, either
            ' "REPORTE=x&NUM_DOC=y" or a bare report number. Otherwise position 2 is the report
            ' number and 3 to 12 are the filters. Positions past 12 are ignored, and with only two
            ' arguments the loop does not run.
            If Args2.Length = 3 Then 'A partir de Argentina
                Call ParseParametros(New String() {Args2(2)})
            Else
                For i = 2 To Args2.Length - 1
                    Select Case i
                        Case 2 : IDReporte = Args2(i)
                        Case 3 : filterResponse01 = Args2(i)
                        Case 4 : filterResponse02 = Args2(i)
                        Case 5 : filterResponse03 = Args2(i)
                        Case 6 : filterResponse04 = Args2(i)
                        Case 7 : filterResponse05 = Args2(i)
                        Case 8 : filterResponse06 = Args2(i)
                        Case 9 : filterResponse07 = Args2(i)
                        Case 10 : filterResponse08 = Args2(i)
                        Case 11 : filterResponse09 = Args2(i)
                        Case 12 : filterResponse10 = Args2(i)
                    End Select

                Next
            End If
            'En caso de que no se hayan recibido parametros por línea de comandos
            'Load Session variables
            loadSessionVariables()


            ' A report number must be positive from either the arguments or the session, otherwise
            ' the process ends.
            If IDReporte > 0 Then
                ' The list always holds ten entries, so the report receives each filter at a fixed
                ' index even when the filter is Nothing.
                FiltersColl = New ArrayList
                FiltersColl.Add(filterResponse01)
                FiltersColl.Add(filterResponse02)
                FiltersColl.Add(filterResponse03)
                FiltersColl.Add(filterResponse04)
                FiltersColl.Add(filterResponse05)
                FiltersColl.Add(filterResponse06)
                FiltersColl.Add(filterResponse07)
                FiltersColl.Add(filterResponse08)
                FiltersColl.Add(filterResponse09)
                FiltersColl.Add(filterResponse10)

                Dim eBook As New LORVAVEX.MINETRA.WinForms.eBook.CLS_Report
                eBook.PerformReport(IDReporte, FiltersColl, sessionId)
            Else
                ' The End statement that follows stops the whole process immediately.
                MessageBox.Show("No recibí el numero de reporte como parámetro", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End
            End If
        Else
            ' Reached when no arguments were given at all. Main then returns without running a
            ' report.
            MessageBox.Show("No recibí como parámetro el número de reporte", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Interprets one combined parameter string, or a report number followed by an option, and sets
    ''' IDReporte, _Num_Doc, Num_doc or XMLBase. Invalid values show a warning and end the process.
    ''' </summary>
    Private Sub ParseParametros(ByVal Args() As String)

        Try

            Parametros = Args

            If Parametros.Length = 1 Then 'Argumentos que vienen de la BD
                'Si el layout.exe es ejecutado directamente, el parametro puede ser igual al número de reporte
                'Sin embargo, si el layout.exe es ejecutado por VBA para imprimir, la forma de hacerlo es:
                'Layout.exe REPORTE=XXX&NUM_DOC=XXX
                If InStr(Parametros(0).Trim, "REPORTE=") > 0 Then


                    Dim arPrm() As String = Split(Parametros(0), "&")
                    If arPrm IsNot Nothing AndAlso arPrm.Length > 0 Then
                        For Each str As String In arPrm
                            If InStr(str.Trim.ToUpper, "REPORTE=") > 0 Then
                                ' Mid from position 9 skips the eight characters of "REPORTE=", so
                                ' the key must open the token. Example: "REPORTE=45&NUM_DOC=1203"
                                ' gives IDReporte 45 and _Num_Doc 1203.
                                If IsNumeric(Mid(str.Trim, 9)) AndAlso CInt(Mid(str.Trim, 9)) > 0 Then
                                    IDReporte = CInt(Mid(str.Trim, 9))
                                Else
                                    MessageBox.Show("No se recibió el número de reporte correctamente: " & str, "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    End
                                End If
                            ElseIf InStr(str.Trim.ToUpper, "NUM_DOC=") > 0 Then
                                ' "NUM_DOC=" is also eight characters long, so the same offset 9
                                ' applies.
                                If IsNumeric(Mid(str.Trim, 9)) AndAlso CInt(Mid(str.Trim, 9)) > 0 Then
                                    _Num_Doc = CInt(Mid(str.Trim, 9))
                                Else
                                    MessageBox.Show("No se recibió el número de reporte correctamente: " & str, "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    End
                                End If
                            End If
                        Next
                    Else
                        MessageBox.Show("No es posible recibir los parámetros para el reporte", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End
                    End If

                Else
                    ' A single value without "REPORTE=" must be a positive integer and is taken as
                    ' the report number.
                    If IsNumeric(Args(0).Trim) AndAlso CInt(Args(0).Trim) > 0 Then
                        IDReporte = CInt(Args(0).Trim)
                    Else
                        MessageBox.Show("No reconozco el parámetro " & Args(0).Trim, "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End
                    End If
                End If
            Else
                'Cuando layout.exe es ejecutado directamente, desde FACTUX en desarrollo
                'Puede ejecutarse:
                'Layout.exe 9 C;   El primer parámetro es C
                'Layout.exe 9 1;   El primer parámetro es alguna otra cosa que no es C, y representa un número de documento
                'Layout.exe 9;     No se envía parámetro alguno. Toma el número de Documento de la sesión
                IDReporte = CInt(Args(0).Trim)
                ' "C" sets XMLBase. A positive number sets Num_doc and leaves XMLBase as it was,
                ' and anything else or a missing second value clears XMLBase. A non-numeric first
                ' value throws in CInt and ends up in the Catch below.
                If Args.Length > 1 AndAlso Args(1).Trim = "C" Then
                    XMLBase = True
                ElseIf Args.Length > 1 AndAlso IsNumeric(Args(1).Trim) AndAlso CInt(Args(1).Trim) > 0 Then
                    Num_doc = CInt(Args(1).Trim)

                Else
                    XMLBase = False
                End If
            End If

        Catch ex As Exception
            ' TargetSite names the method in which the exception was raised, which can be a method
            ' called from here.
            MessageBox.Show("Error en la función ParseParametros(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the report number, the ten filters and a start-process value from the session whose
    ''' number is sessionId. Keys are prefixed with ModuleName, giving for example
    ''' "REPORTE.REPORT_ID".
    ''' </summary>
    Private Sub loadSessionVariables()
        Try
            Dim sessVarComp As New CLS_SESS_VARS(CStr(sessionId))
            ' An unknown or zero session leaves all values from the command line untouched.
            If sessVarComp.getSessionId() = 0 Then Exit Sub
            Dim result As String, hasError As Boolean
            'Load values from session object
            result = sessVarComp.getVar(ModuleName & "REPORT_ID", hasError)
            ' An empty result keeps the earlier value. Text that CInt cannot convert is swallowed
            ' by the inner Catch, so the previous IDReporte survives.
            If result.Length > 0 Then
                Try
                    IDReporte = CInt(result)
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "FILTER_RESP01", hasError)
            If result.Length > 0 Then
                Try
                    filterResponse01 = result
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "FILTER_RESP02", hasError)
            If result.Length > 0 Then
                Try
                    filterResponse02 = result
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "FILTER_RESP03", hasError)
            If result.Length > 0 Then
                Try
                    filterResponse03 = result
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "FILTER_RESP04", hasError)
            If result.Length > 0 Then
                Try
                    filterResponse04 = result
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "FILTER_RESP05", hasError)
            If result.Length > 0 Then
                Try
                    filterResponse05 = result
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "FILTER_RESP06", hasError)
            If result.Length > 0 Then
                Try
                    filterResponse06 = result
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "FILTER_RESP07", hasError)
            If result.Length > 0 Then
                Try
                    filterResponse07 = result
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "FILTER_RESP08", hasError)
            If result.Length > 0 Then
                Try
                    filterResponse08 = result
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "FILTER_RESP09", hasError)
            If result.Length > 0 Then
                Try
                    filterResponse09 = result
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "FILTER_RESP10", hasError)
            If result.Length > 0 Then
                Try
                    filterResponse10 = result
                Catch ex As Exception
                End Try
            End If
            result = sessVarComp.getVar(ModuleName & "START_PROCESS", hasError)
            If result.Length > 0 Then
                Try
                    startProcess = result
                Catch ex As Exception
                End Try
            End If
            'End load values from session object
        Catch ex As Exception
            ' Any failure while reading the session is reported, and the values already loaded are
            ' kept.
            MessageBox.Show("Error en la función loadSessionVariables(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module

''' <summary>
''' Holds the current user, which Main sets before any report runs.
''' </summary>
Public Module ModConfig
    Public gUsuario As New LORVAVEX.PROCNASA.Classes.CLS_USUARIO

End Module
