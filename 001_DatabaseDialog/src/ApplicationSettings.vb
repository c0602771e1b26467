' Saves a form's window state and bounds as strings through Registry.SaveUserSettings under a
' section and subsection the caller gives, and puts them back on the next start through
' RestoreApplicationSettings. Save and restore must use the same section and subsection for the
' values to carry over. Stored values are used only when all five keys are present. If any key is
' missing, or the restored window lies off every screen, the form gets default bounds taken from
' the primary screen.
Option Strict Off
Option Explicit On

Friend Class ApplicationSettings

    Friend Shared Sub SaveApplicationSettings(ByVal frm As System.Windows.Forms.Form, ByVal sSection As String, ByVal sSubsection As String)
        ' saves the current window size and position to local registry
        ' the values are loaded again in method RestoreApplicationSettings()

        On Error Resume Next

        ' A minimized form is not saved, so the values stored last time are kept and are not
        ' overwritten with those of a minimized window.
        If frm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            ' CStr turns the enum into its number as text, and the CType in
            ' RestoreApplicationSettings turns that number back into the enum.
            Registry.SaveUserSettings(sSection, sSubsection, "WindowState", CStr(frm.WindowState))
            Registry.SaveUserSettings(sSection, sSubsection, "WindowTop", CStr(frm.Top))
            Registry.SaveUserSettings(sSection, sSubsection, "WindowLeft", CStr(frm.Left))
            Registry.SaveUserSettings(sSection, sSubsection, "WindowHeight", CStr(frm.Height))
            Registry.SaveUserSettings(sSection, sSubsection, "WindowWidth", CStr(frm.Width))
        End If

    End Sub

    Friend Shared Sub RestoreApplicationSettings(ByVal frm As System.Windows.Forms.Form, ByVal sSection As String, ByVal sSubSection As String)
        ' loads the last known values for window position and size and sets them

        Dim bIsVisible As Boolean

        On Error Resume Next

        ' All five keys must be non-empty, so a set that was only partly written falls back to the
        ' defaults; because And does not short-circuit, all five keys are always read.
        If Registry.GetUserSettings(sSection, sSubSection, "WindowState", "") <> "" And _
           Registry.GetUserSettings(sSection, sSubSection, "WindowTop", "") <> "" And _
           Registry.GetUserSettings(sSection, sSubSection, "WindowLeft", "") <> "" And _
           Registry.GetUserSettings(sSection, sSubSection, "WindowHeight", "") <> "" And _
           Registry.GetUserSettings(sSection, sSubSection, "WindowWidth", "") <> "" Then

            ' Under On Error Resume Next, a stored value that cannot be converted skips only its
            ' own assignment, and the form keeps its current value for that property.
            frm.WindowState = CType(Registry.GetUserSettings(sSection, sSubSection, "WindowState", ""), System.Windows.Forms.FormWindowState)
            frm.Top = CInt(Registry.GetUserSettings(sSection, sSubSection, "WindowTop", ""))
            frm.Left = CInt(Registry.GetUserSettings(sSection, sSubSection, "WindowLeft", ""))
            frm.Height = CInt(Registry.GetUserSettings(sSection, sSubSection, "WindowHeight", ""))
            frm.Width = CInt(Registry.GetUserSettings(sSection, sSubSection, "WindowWidth", ""))

            ' Form position only stored in local registry. So make sure that
            ' form is visible after restoring its position from the local registry
            bIsVisible = IsFormVisible(frm)

            ' Runs only after all bounds are applied, so the check sees the restored position.
            If bIsVisible = False Then
                RestoreDefaultApplicationSettings(frm)
            End If
        Else
            RestoreDefaultApplicationSettings(frm)
        End If

    End Sub

    Private Shared Sub RestoreDefaultApplicationSettings(ByVal frm As System.Windows.Forms.Form)

        On Error Resume Next

        frm.WindowState = System.Windows.Forms.FormWindowState.Normal
        ' These give a centred window at half the screen height and two thirds of its width; for
        ' example, a 1920x1080 primary screen gives Top 270, Left 320, Height 540 and Width 1280.
        frm.Top = CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Size.Height / 4)
        frm.Left = CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Size.Width / 6)
        frm.Height = CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Size.Height / 2)
        frm.Width = CInt(2 * System.Windows.Forms.Screen.PrimaryScreen.Bounds.Size.Width / 3)

    End Sub

    ''' <summary>
    ''' Returns False only when both test points lie outside SystemInformation.VirtualScreen, the
    ''' area covering all monitors, so a window that is only partly off screen still counts as
    ''' visible.
    ''' </summary>
    Private Shared Function IsFormVisible(ByVal oform As System.Windows.Forms.Form) As Boolean

        ' Verify that a window is visible inside the current screen
        ' window edges can be placed outside the screen
        ' Copied from Cascade sample module

        If oform.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
            If (Not System.Windows.Forms.SystemInformation.VirtualScreen.Contains(oform.Location.X + 4, oform.Location.Y + 4) And Not System.Windows.Forms.SystemInformation.VirtualScreen.Contains(oform.Location.X + oform.Size.Width - 8, oform.Location.Y - 8)) Then
                IsFormVisible = False
                Exit Function
            End If
        Else
            ' For example, a form 400 wide at (-500, 100) has its top corners at x -500 and -100;
            ' if the virtual screen starts at x 0, both corners are outside and the defaults are
            ' applied. At (-200, 100) the right corner is at x 200, which is on screen.
            If (Not System.Windows.Forms.SystemInformation.VirtualScreen.Contains(oform.Location) And Not System.Windows.Forms.SystemInformation.VirtualScreen.Contains(oform.Location.X + oform.Size.Width, oform.Location.Y)) Then
                IsFormVisible = False
                Exit Function
            End If
        End If

        ' Reached when at least one test point is on screen.
        IsFormVisible = True

    End Function

End Class
