' Security suite numbers 0 to 2, each assigned explicitly.
Namespace Driver.Cosem.Secure
	Public Enum SecuritySuite
		AesGcm128 = 0
		EcdhEcdsaAesGcm128Sha256 = 1
		EcdhEcdsaAesGcm256Sha384 = 2
	End Enum
End Namespace
