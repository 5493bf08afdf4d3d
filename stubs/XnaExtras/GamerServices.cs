// Stand-in for XNA 3.1's Microsoft.Xna.Framework.GamerServices (not in MonoGame): no gamer is
// ever signed in, the marketplace and sign-in guides do nothing, and the title answers trial mode
// unless a test's own call sets Guide.SimulateTrialMode to false.
using System;
using System.Threading;
using Microsoft.Xna.Framework.Storage;

namespace Microsoft.Xna.Framework.GamerServices
{
    public static class Guide
    {
        /// <summary>True (trial) from the start; only a test's own call changes it.</summary>
        public static bool SimulateTrialMode { get; set; } = true;

        public static bool IsTrialMode
        {
            get { return SimulateTrialMode; }
        }

        /// <summary>No selector is shown: the one storage device is chosen at once and the callback runs before this returns.</summary>
        public static IAsyncResult BeginShowStorageDeviceSelector(AsyncCallback callback, object state)
        {
            var result = new CompletedResult(state, StorageDevice.Default);
            if (callback != null)
                callback(result);
            return result;
        }

        public static StorageDevice EndShowStorageDeviceSelector(IAsyncResult result)
        {
            return ((CompletedResult)result).Device;
        }

        public static void ShowMarketplace(PlayerIndex player)
        {
        }

        public static void ShowSignIn(int paneCount, bool onlineOnly)
        {
        }

        sealed class CompletedResult : IAsyncResult
        {
            readonly ManualResetEvent _done = new ManualResetEvent(true);

            public CompletedResult(object state, StorageDevice device)
            {
                AsyncState = state;
                Device = device;
            }

            public StorageDevice Device { get; }
            public object AsyncState { get; }
            public WaitHandle AsyncWaitHandle { get { return _done; } }
            public bool CompletedSynchronously { get { return true; } }
            public bool IsCompleted { get { return true; } }
        }
    }

    public class Gamer
    {
        public string Gamertag { get; protected set; }

        /// <summary>Nobody signs in here: every index answers null.</summary>
        public static SignedInGamerCollection SignedInGamers { get; } = new SignedInGamerCollection();
    }

    public class SignedInGamer : Gamer
    {
        public bool IsSignedInToLive { get; protected set; }
        public GamerPrivileges Privileges { get; } = new GamerPrivileges();
    }

    public class GamerPrivileges
    {
        public bool AllowPurchaseContent { get; internal set; }
    }

    public class SignedInGamerCollection
    {
        public SignedInGamer this[PlayerIndex index]
        {
            get { return null; }
        }
    }

    /// <summary>The game adds it to its components; there is no service behind it to pump.</summary>
    public class GamerServicesComponent : IGameComponent
    {
        public GamerServicesComponent(object game)
        {
            Game = game;
        }

        public object Game { get; }

        public void Initialize()
        {
        }
    }
}
