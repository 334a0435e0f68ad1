' Fixes the running product to one edition and one language, and derives everything else from the
' edition. CurrentEdition is the single source for the product code, software name, edition name
' and the IsTrial, IsCommTeaching and IsCommNetAdmin flags, so changing its returned value
' switches all of them together. CurrentLanguage is likewise a constant.
Option Explicit On 

Namespace Plugins.CommBase
	Public NotInheritable Class Localization
		''' <summary>
		''' The values are distinct powers of two, but the properties below only compare them for
		''' equality and never treat them as combined flags.
		''' </summary>
		Public Enum CommEditionConstants As Integer
			None = 0
			CTCampusAndSchool = 1
			CTSmallBusiness = 2
            CTTrial = 4
			CNAEnterprise = 8
			CNATrial = 32
			CTEnterprise = 64
			CNASmallBusiness = 128
		End Enum

		Public Enum CommLanguage As Integer
			German = 0
			NoLang = &HFFFF
		End Enum

		Public Shared ReadOnly Property CurrentEdition() As CommEditionConstants
			Get
                ' Hard-wired to CTTrial, so IsTrial and IsCommTeaching are True and IsCommNetAdmin
                ' is False. CurrentSoftwareName gives "CommTeaching" and CurrentEditionName gives
                ' "Trial Edition".
                Return CommEditionConstants.CTTrial
			End Get
		End Property

		Public Shared ReadOnly Property GetMsiProductCode() As String
			Get
				Dim strRetVal As String
				' Editions of the same family share one code string, except each family's trial,
				' which has its own. None matches no case and returns Nothing.
				Select Case CurrentEdition
					Case CommEditionConstants.CNAEnterprise, CommEditionConstants.CNASmallBusiness
						strRetVal = "{5A7184D0-F8A9-4988-821D-4A4B674FDFDB}"
					Case CommEditionConstants.CNATrial
						strRetVal = "{6C1FC372-D9E5-4E53-AA99-6EE6312D79B4}"
					Case CommEditionConstants.CTCampusAndSchool, CommEditionConstants.CTEnterprise, CommEditionConstants.CTSmallBusiness
						strRetVal = "{DBA34725-C36B-4850-A40B-4D3FEA9020A8}"
					Case CommEditionConstants.CTTrial
						strRetVal = "{4227ACFC-CF5B-4B38-9ED1-1728967AF705}"
				End Select
				Return strRetVal
			End Get
		End Property

		Public Shared ReadOnly Property IsCommNetAdmin() As Boolean
			Get
				' Defined as the complement of IsCommTeaching, so None also counts as
				' CommNetAdmin.
				Return Not IsCommTeaching
			End Get
		End Property

        Public Shared ReadOnly Property IsTrial() As Boolean
            Get
                Return (CurrentEdition = CommEditionConstants.CNATrial) OrElse (CurrentEdition = CommEditionConstants.CTTrial)
            End Get
        End Property

        Public Shared ReadOnly Property IsCommTeaching() As Boolean
            Get
                Return (CurrentEdition = CommEditionConstants.CTCampusAndSchool) OrElse (CurrentEdition = CommEditionConstants.CTEnterprise) OrElse (CurrentEdition = CommEditionConstants.CTSmallBusiness) OrElse (CurrentEdition = CommEditionConstants.CTTrial)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentSoftwareName() As String
            Get
                Select Case CurrentEdition
                    Case CommEditionConstants.CTCampusAndSchool, CommEditionConstants.CTEnterprise, CommEditionConstants.CTSmallBusiness, CommEditionConstants.CTTrial
                        Return "CommTeaching"
                    ' Covers the CNA editions and also None.
                    Case Else
                        Return "CommNetAdmin"
                End Select
            End Get
        End Property

        Public Shared ReadOnly Property CurrentEditionName() As String
            Get
                Dim strRetVal As String
                ' Enterprise and small business share a name across both families. None leaves
                ' strRetVal unset, so Nothing is returned.
                Select Case CurrentEdition
                    Case CommEditionConstants.CNAEnterprise, CommEditionConstants.CTEnterprise
                        strRetVal = "Enterprise Edition"
                    Case CommEditionConstants.CNASmallBusiness, CommEditionConstants.CTSmallBusiness
                        strRetVal = "Small Business Edition"
                    Case CommEditionConstants.CTCampusAndSchool
                        strRetVal = "Campus & School"
                    Case CommEditionConstants.CNATrial, CommEditionConstants.CTTrial
                        strRetVal = "Trial Edition"
                End Select
                Return strRetVal
            End Get
        End Property

		Public Shared ReadOnly Property CurrentLanguage() As CommLanguage
			Get
				Return CommLanguage.German
			End Get
		End Property
	End Class
End Namespace
