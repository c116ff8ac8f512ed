Imports Engine_PCDLRN.Language
Imports System.IO
Imports Engine_PCDLRN.LORROTIX
Imports System.ComponentModel

Namespace AppLicensing
	Public Class Licensing


		Private ReadOnly ShowReq As Boolean
		Private ReadOnly ShowMsg As Boolean
		''' <summary>
		''' Copied from MsgInfo in the constructor; the value 200 makes GetLicenseInfo demand
		''' administrator rights before it opens the license request form.
		''' </summary>
		Private ReadOnly CodeKey As Integer
		Private MsgInfo As License.MSGBoxComments_ApplicationInformations

		Public Property License As Attributes

		''' <summary>
		''' Leaves MsgInfo and License as Nothing, so only ShowLicenseInfo and ShowLicenseRequest,
		''' which take their own arguments, are usable on such an instance.
		''' </summary>
		Public Sub New()

		End Sub

		''' <summary>
		''' Runs the whole license check at construction, so License is filled, and any message
		''' boxes or the request form have been shown, before the constructor returns.
		''' </summary>
		Public Sub New(appInfo As License.MSGBoxComments_ApplicationInformations, showRequest As Boolean, showErrorMessage As Boolean)
			ShowReq = showRequest
			ShowMsg = showErrorMessage
			' MsgInfo must be set before GetLicenseInfo runs, because the path, file name, code
			' keys and all message texts are read from it.
			MsgInfo = MdlSetSupportedInfos.SetAllSupportedInformations(appInfo)
			CodeKey = MsgInfo.CodeKeyForReadLicenseOrLicenseRequest
			License = GetLicenseInfo()
		End Sub


		''' <summary>
		''' Reads the license file from the application folder, or falls back to the EID check when
		''' there is no file. It then validates the result and may open the request form, returning
		''' the filled Attributes.
		''' </summary>
		Private Function GetLicenseInfo() As Attributes
			Dim lic As New Attributes With {.Product = MsgInfo.CommentTitle}
			Try
				Dim licFile As String = System.IO.Path.Combine(MsgInfo.ApplicationPath, MsgInfo.LicenseOrLicenseRequestFile)
				If Not File.Exists(licFile) Then
					' Only Valid is copied back here, but CheckPcDmis receives the same object and
					' may already have filled EID, Model, Options and the other fields.
					lic.Valid = CheckPcDmis(lic).Valid
				Else
					Dim data = EncodeFile(licFile)
					If data IsNot Nothing Then

						' Lines are split on CR and then trimmed, so the LF of CRLF line ends is
						' removed from each entry.
						Dim split = data.Split(ControlChars.Cr)
						Dim s = split.Select(Function(x) x.Trim()).ToArray()

						lic.LicenseFile.IsLicense = s(0).Equals("Softwarelizenz NET Version", StringComparison.InvariantCultureIgnoreCase)
						lic.LicenseFile.Exists = s.Length > 0
						lic.LicenseFile.Name = licFile
						lic.AppCodeKey = CInt(s(1))
						lic.ID = s(2)

						' The ID prefix alone selects the model; any other ID is treated as an EID
						' and also stored in Pcd.EID.
						If s(2).StartsWith("LORROTIX-") Then
							lic.Model = Attributes.LicModel.ProductKey
						Else
							lic.Model = Attributes.LicModel.PcDmisEID
							lic.Pcd.EID = s(2)
						End If

						lic.Custom.Order = s(3)
						lic.Version = CInt(s(4))
						' Only the part before the first "|" counts, so "2|abc" gives Type 2
						' (Abonement).
						lic.Type = CInt(s(5).Split("|"c)(0))
						lic.Volume = CInt(s(6))
						lic.Expire = s(7)
						lic.Custom.Name = s(8)
						lic.Custom.Plant = s(9)

						Dim cnt = s.Count
						' Testen ob Streetname exist
						If s.Count > 10 Then
							If s(10).StartsWith("|>") Then
								cnt = 12
								lic.Custom.Street = s(10).Replace("|>", "")
								lic.Custom.ZipCode = s(11)
							Else
								cnt = 10
							End If

							If s.Count > cnt Then
								' Lines starting with "//" go to LogInfo. A numeric line such as
								' "3" is stored with the text at index 3 of AdditionalOptions when
								' that list has at least 4 entries. Every other line is stored
								' with a Nothing value.
								For n = cnt To s.Count - 1
									If s(n).StartsWith("//") Then
										lic.LogInfo.Add(s(n))
										Continue For
									End If
									Dim ls = MsgInfo.LanguageStrings.AdditionalOptions
									Dim key = 0
									Dim vl As String = Nothing
									If Integer.TryParse(s(n), Nothing) Then
										key = CInt(s(n))
										If ls IsNot Nothing AndAlso ls.Count > key Then
											vl = ls(key)
											lic.Options.Add(s(n), vl)
										End If
									End If
									If vl Is Nothing Then lic.Options.Add(s(n), vl)
								Next
							End If

						End If

						' Validation runs only when EncodeFile returned data; otherwise Valid
						' keeps its default of False.
						lic.Valid = ValidateLicFile(lic)

					End If
				End If

				If lic.Valid = False AndAlso ShowReq = True Then
					' With code key 200 and no admin rights, the method warns and returns at once,
					' without showing the request form.
					If CodeKey = 200 AndAlso IsAdmin() = False Then
						Const txt = "You need administrator privileges to create the license request!"
						MessageBox.Show(txt, DLLInfo, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
						Return lic
					End If

					Dim fLicRequest = New FrmAppLicRequest(lic, MsgInfo)
					fLicRequest.ShowDialog()
				End If

				Return lic

			Catch ex As Exception
				' Any parse failure, such as too few lines, ends here; the stack trace is logged
				' and the empty Attributes below is returned with Valid False.
				DebugdateiSchreibenUndSchliessen(ex.StackTrace, MsgInfo.FolderAlleUserSettings, True)
			End Try
			Return New Attributes()
		End Function

		''' <summary>
		''' The checks run in a fixed order: header, software code key, major version, then volume
		''' rules. The first failure writes ErrorText, shows it when ShowMsg is set and returns
		''' False.
		''' </summary>
		Private Function ValidateLicFile(ByRef lic As Attributes) As Boolean
			Dim errorText As String = Nothing
			Try
				If lic.LicenseFile.IsLicense = False Then
					lic.ErrorText = MsgInfo.CommentItIsNotALicenseFile
					If ShowMsg Then InfoLicenseFalse(MsgInfo.CommentItIsNotALicenseFile, Nothing)
					Return False
				End If

				If lic.AppCodeKey <> MsgInfo.SoftwareCodeKey Then
					lic.ErrorText = MsgInfo.CommentFalseSoftwareCodeKey
					If ShowMsg Then InfoLicenseFalse(MsgInfo.CommentFalseSoftwareCodeKey, Nothing)
					Return False
				End If

				If lic.Version <> MsgInfo.ApplicationMajorVersion Then
					lic.ErrorText = MsgInfo.CommentApplicationMajorVersionIsHigherThanInLicense
					If ShowMsg Then InfoLicenseFalse(MsgInfo.CommentApplicationMajorVersionIsHigherThanInLicense, Nothing)
					Return False
				End If

				' Single licenses check the expiry date and the model. Corporate and Enterprise
				' licenses only need an order number. Any other volume value falls through to the
				' final Return False.
				Select Case lic.Volume
					Case Attributes.LicVolume.Single
						If Not lic.Expire.ToUpper().Equals("UNBEGRENZT") Then
							' The expiry text is stored in de-DE format and is converted to the
							' current culture before Convert.ToDateTime parses it.
							Dim newDate = ConvertDateTimeToCulture(lic.Expire,
																"de-DE",
																Globalization.CultureInfo.CurrentCulture.Name)
							Dim expMode = Convert.ToDateTime(newDate)
							Dim nToday As Date = Today()
							' This is the absolute day distance. For example, an expiry on the
							' 10th with today the 12th gives 2 here, and the past branch below
							' then fails.
							lic.ValidDays = Math.Abs(CInt(expMode.ToOADate - (nToday.ToOADate)))
							If CDbl(nToday.ToOADate) > expMode.ToOADate Then

								errorText = $"{MsgInfo.CommentExpiryDateIsExceeded} {lic.ValidDays} {MsgInfo.CommentExpiryDateWillBeExceeded2}"
								lic.ErrorText = errorText
								If ShowMsg Then InfoLicenseFalse(errorText, Nothing)
								Return False

							ElseIf (expMode.ToOADate - nToday.ToOADate >= 0) AndAlso (expMode.ToOADate - nToday.ToOADate <= 5) Then

								errorText = $"{MsgInfo.CommentExpiryDateWillBeExceeded1} {lic.ValidDays} {MsgInfo.CommentExpiryDateWillBeExceeded2}"
								lic.ErrorText = errorText
								If ShowMsg Then InfoLicenseFalse(errorText, Nothing)
							End If
						End If

						Select Case lic.Model
							Case Attributes.LicModel.ProductKey
								Dim prodKey = ProductKey(Nothing)
								Dim regKey As Boolean = My.Computer.Registry.ClassesRoot.OpenSubKey(StringReverse(CryptCaesar(prodKey))) IsNot Nothing
								' The license fails unless the product key equals the license ID
								' and RegKeyExistsAndMatch succeeds. It also fails whenever a
								' ClassesRoot subkey built from the key exists.
								If (prodKey = lic.ID AndAlso
									RegKeyExistsAndMatch(CryptCaesar(prodKey), lic.ID, prodKey)) = False OrElse regKey Then
									errorText = "License is not valid"
									lic.ErrorText = errorText
									If ShowMsg Then InfoLicenseFalse(errorText, Nothing)
									Return False
								End If

								Return True

							Case Attributes.LicModel.PcDmisEID
								Return CheckPcDmis(lic).Valid

							' HDDInfo and HULK models leave the select and end in Return False.
							Case Else
								Exit Select
						End Select

					Case Attributes.LicVolume.Corporate, Attributes.LicVolume.Enterprise

						' Demo licenses may have an empty order; every other type needs one.
						If lic.Type <> Attributes.LicType.Demo AndAlso String.IsNullOrEmpty(lic.Custom.Order) Then
							errorText = "Order is missing"
							lic.ErrorText = errorText
							If ShowMsg Then InfoLicenseFalse(errorText, Nothing)
							Return False
						End If

						Return True

				End Select


			Catch ex As Exception
				DebugdateiSchreibenUndSchliessen(ex.StackTrace, MsgInfo.FolderAlleUserSettings, True)
			End Try
			Return False
		End Function

		''' <summary>
		''' Loads the registered versions and reads the EID when at least one version exists. An EID
		''' beginning with "99999" returns a complete demo license with every additional option.
		''' Otherwise the license is valid only when a license file was read and its ID equals the
		''' EID.
		''' </summary>
		Private Function CheckPcDmis(ByRef lic As Attributes) As Attributes
			' Frame 0 is this method itself, so the error message always shows "CheckPcDmis".
			Dim caller = New StackTrace().GetFrame(0).GetMethod().Name

			Try
				Dim eid As String = Nothing
				Dim errorText As String = Nothing
				lic.Pcd.Versions = Automation.RegisteredPcdlrnVersions.CreateRegisteredPcdlrnVersions

				' When Versions is Nothing, the null-conditional comparison yields Nothing, and
				' the branch is skipped.
				If lic.Pcd.Versions?.RegisterdVersions.Count > 0 Then
					eid = PcdmisEID()

					If String.IsNullOrWhiteSpace(eid) = False Then
						lic.Pcd.EID = eid
						lic.Model = Attributes.LicModel.PcDmisEID

						If eid.StartsWith("99999") Then
							lic.ID = eid
							lic.Valid = True
							lic.Version = MsgInfo.ApplicationMajorVersion
							For x = 0 To MsgInfo.LanguageStrings.AdditionalOptions.Count - 1
								lic.Options.Add(x.ToString, MsgInfo.LanguageStrings.AdditionalOptions(x))
							Next
							lic.Custom.Order = "Demo"
							lic.Custom.Name = "Hexagon"
							lic.Expire = "unbegrenzt"
							lic.Type = 1
							lic.Volume = 1
							Return lic
						End If
					End If
				End If

				If lic.LicenseFile.Exists Then
					' eid stays Nothing when no version is registered or the EID is blank, so no
					' ID can match it then.
					If String.IsNullOrEmpty(lic.ID) = False AndAlso lic.ID.Equals(eid) Then
						lic.Valid = True
						Return lic
					Else
						errorText = "License is not valid"
						lic.ErrorText = errorText
						If ShowMsg Then InfoLicenseFalse(errorText, Nothing)
					End If
				Else
					errorText = "License is missing"
					lic.ErrorText = errorText
					If ShowMsg Then InfoLicenseFalse(errorText, Nothing)
				End If

			Catch ex As Exception
				' Unlike the other methods, this one reports errors in a message box instead of
				' the debug file, and it returns lic as it stands.
				Const ls = vbCrLf
				Dim txt = $"<{caller}>{ls}Error while check PC-DMIS EID !"
				System.Windows.Forms.MessageBox.Show(txt, DLLInfo, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.DefaultDesktopOnly)
			End Try
			Return lic
		End Function

		Public Sub ShowLicenseInfo(lic As Attributes, lngStr As License.MSGBoxComments_ApplicationInformations)
			Dim f = New FrmAppLicense(lic, lngStr)
			f.ShowDialog()
		End Sub

		Public Sub ShowLicenseRequest(lic As Attributes, lngStr As License.MSGBoxComments_ApplicationInformations)
			Dim f = New FrmAppLicRequest(lic, lngStr)
			f.ShowDialog()
		End Sub

		<EditorBrowsable(EditorBrowsableState.Never)>
		Public Class Attributes
			Public Enum LicModel
				HDDInfo
				PcDmisEID
				ProductKey
				HULK
			End Enum

			Public Enum LicType
				Demo = 1
				Abonement
				Purchased
			End Enum

			Public Enum LicVolume
				[Single] = 1
				Corporate
				Enterprise
			End Enum


			Public Property ID As String
			Public Property Expire As String
			''' <summary>
			''' Assigned from an Integer day count in ValidateLicFile and converted implicitly to a
			''' string.
			''' </summary>
			Public Property ValidDays As String
			Public Property Product As String
			Public Property ErrorText As String
			Public Property AppCodeKey As Integer
			Public Property Version As Integer
			Public Property Valid As Boolean
			Public Property Pcd As New Pcd()
			Public Property Custom As New Customer
			Public Property LicenseFile As New LicFile
			Public Property LogInfo As New List(Of String)
			Public Property Options As New Dictionary(Of String, String)
			Public Property Type As LicType
			Public Property Model As LicModel
			Public Property Volume As LicVolume

			Public Overrides Function ToString() As String
				Return $"{Product}; {ID}; {Volume}"
			End Function
		End Class

		<EditorBrowsable(EditorBrowsableState.Never)>
		Public Class Customer
			Public Property Name As String
			Public Property Order As String
			Public Property Street As String
			Public Property ZipCode As String
			Public Property Plant As String

			Public Overrides Function ToString() As String
				Return $"{Name}; {Plant}"
			End Function
		End Class

		<EditorBrowsable(EditorBrowsableState.Never)>
		Public Class LicFile
			Public Property Name As String
			Public Property Exists As Boolean
			Public Property IsLicense As Boolean

			Public Overrides Function ToString() As String
				Return $"Exists: {Exists}; {Name}"
			End Function
		End Class

		<EditorBrowsable(EditorBrowsableState.Never)>
		Public Class Pcd

			Public Property EID As String
			Public Property Versions As Automation.IRegisteredPcdlrnVersions

			Public Overrides Function ToString() As String
				Return $"PC-DMIS ID: {EID}"
			End Function
		End Class

	End Class


End Namespace
