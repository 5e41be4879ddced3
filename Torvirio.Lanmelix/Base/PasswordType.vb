' Declares two password kinds; Tobis is 0 and therefore the default.
Namespace Base
	Public Enum PasswordType
		Tobis
		Hdoc
	End Enum
End Namespace
