// Stand-in for the vendor's sign-in service (Torlavex SDK, not available here): there is no
// account server, so the user is never signed in and is not VIP; signing in leaves it so.
using System;
using System.Threading.Tasks;

namespace Torlavex.AppBase
{
    public enum LoginState
    {
        LoginOut,
    }
}

namespace Torlavex.AppBase.Account
{
    public class AccountService
    {
        public LoginState LoginState => LoginState.LoginOut;
        public bool IsLogin => false;
        public UserInfo User { get; } = new UserInfo();

        public event EventHandler LoginStateChanged;
        public event EventHandler UserChanged;

        /// <summary>No sign-in service: the account stays signed out and false is answered.</summary>
        public Task<bool> LoginAsync()
        {
            return Task.FromResult(false);
        }

        /// <summary>Never signed in, so nothing changes.</summary>
        public Task LogoutAsync()
        {
            return Task.CompletedTask;
        }
    }

    public class UserInfo
    {
        public bool IsVip => false;
        public string Name => null;
        public DateTime? VipExpiredTime => null;
    }
}
