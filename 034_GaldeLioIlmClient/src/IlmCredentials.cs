using System;

namespace GaldeLio.IlmClient
{
    /// <summary>
    /// The user name, password and client secret that AuthHandler signs in with. Stored settings
    /// deserialize into it by property name.
    /// </summary>
    public sealed class IlmCredentials
    {
        public string Username { get; set; }
        public string Password { get; set; }
        public string ClientSecret { get; set; }

        /// <summary>
        /// Throws ArgumentException naming the first missing value; all three are needed by the
        /// token endpoint.
        /// </summary>
        public void Validate()
        {
            if (string.IsNullOrWhiteSpace(Username)) throw new ArgumentException("The user name is missing.", nameof(Username));
            if (string.IsNullOrEmpty(Password)) throw new ArgumentException("The password is missing.", nameof(Password));
            if (string.IsNullOrEmpty(ClientSecret)) throw new ArgumentException("The client secret is missing.", nameof(ClientSecret));
        }
    }
}
