' Friend association lifecycle: Idle, pending, associated, then pending release.
Namespace Driver.Cosem
	Friend Enum CosemState
		Idle
		AssociationPendig
		Associated
		AssociationReleasePendig
	End Enum
End Namespace
