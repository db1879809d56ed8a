' Issues and reads HMAC-SHA256 signed JWTs that carry a user id and an application id.
' GenerateTokenSecret makes a random key and returns it as Base64. GenerateToken and ReadToken
' must both be given that same Base64 string, because each decodes it into the symmetric key used
' to sign the token or to check its signature.
Imports System.IdentityModel.Tokens.Jwt
Imports System.Security.Claims
Imports Microsoft.IdentityModel.Tokens
Imports System.Text
Imports System.Security.Cryptography
Imports System
Public Class BearerTokenService

    Public Shared Function GenerateTokenSecret() As String

        Dim key As Byte()

        ' ReDim with an upper bound of 31 gives 32 bytes, a 256-bit key that suits the HMAC-SHA256
        ' signing used in GenerateToken.
        ReDim key(31)

        Using gen = New RNGCryptoServiceProvider()

            gen.GetBytes(key)

        End Using

        Return Convert.ToBase64String(key)

    End Function

    Public Shared Function GenerateToken(userId As Integer, applicationId As Integer, base64Secret As String) As String

        Dim key As Byte() = Convert.FromBase64String(base64Secret)

        Dim tokenHandler As JwtSecurityTokenHandler = New JwtSecurityTokenHandler()

        Dim claims As Claim()

        ReDim claims(1)

        ' These two claim type strings must match the ones ReadToken looks up; a claim it can't
        ' find makes that value come back as -1.
        claims(0) = New Claim("http://schemas.xmlsoap.org/ws/2005/05/identity/claims/nameidentifier", userId.ToString())
        claims(1) = New Claim("applicationId", applicationId.ToString())

        Dim tokenDescriptor = New SecurityTokenDescriptor() With {
            .Subject = New ClaimsIdentity(claims),
            .SigningCredentials = New SigningCredentials(New SymmetricSecurityKey(key), "http://www.w3.org/2001/04/xmldsig-more#hmac-sha256")
        }

        Dim plainToken = tokenHandler.CreateToken(tokenDescriptor)
        Dim signedAndEncodedToken = tokenHandler.WriteToken(plainToken)

        Return signedAndEncodedToken

    End Function

    Public Shared Function ReadToken(token As String, base64Secret As String) As (userId As Integer, applicationId As Integer)

        Dim key As Byte() = Convert.FromBase64String(base64Secret)

        ' Only the signature is checked here; issuer, audience and lifetime are not, so a token
        ' signed with the same key still reads, whatever its age.
        Dim validationParams = New TokenValidationParameters() With {
            .ValidateIssuer = False,
            .ValidateAudience = False,
            .ValidateLifetime = False,
            .ValidateIssuerSigningKey = True,
            .IssuerSigningKey = New SymmetricSecurityKey(key)
        }

        Dim tokenHandler = New JwtSecurityTokenHandler
        Dim validatedToken As SecurityToken = Nothing

        ' ValidateToken throws when the signature doesn't match the key, so a rejected token never
        ' reaches the claim lookups.
        Dim principal As ClaimsPrincipal = tokenHandler.ValidateToken(token, validationParams, validatedToken)

        Dim userIdString = principal.FindFirst("http://schemas.xmlsoap.org/ws/2005/05/identity/claims/nameidentifier")?.Value
        Dim applicationIdString = principal.FindFirst("applicationId")?.Value

        ' A missing or non-numeric claim gives -1; for example, a token without applicationId
        ' returns (userId, -1).
        Dim userId As Integer = If(Integer.TryParse(userIdString, Nothing), Convert.ToInt32(userIdString), -1)
        Dim applicationId As Integer = If(Integer.TryParse(applicationIdString, Nothing), Convert.ToInt32(applicationIdString), -1)

        Return (userId, applicationId)

    End Function

End Class
