' The profile of the signed-in user, as the page's Profile property casts it.
Public Class ProfileCommon
    Inherits System.Web.Profile.ProfileBase
End Class
