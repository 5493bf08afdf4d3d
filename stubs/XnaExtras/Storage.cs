// Stand-in for XNA 3.1's Microsoft.Xna.Framework.Storage (not in MonoGame): one always-connected
// device whose containers are real folders under RootFolder, so files written there are read back.
using System;
using System.IO;

namespace Microsoft.Xna.Framework.Storage
{
    public class StorageDevice
    {
        /// <summary>The device the storage selector hands out.</summary>
        public static StorageDevice Default { get; } = new StorageDevice();

        /// <summary>Where containers live; a test may point it at a folder of its own.</summary>
        public static string RootFolder { get; set; } = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create),
            "SavedGames", AppDomain.CurrentDomain.FriendlyName);

        public bool IsConnected
        {
            get { return true; }
        }

        public StorageContainer OpenContainer(string titleName)
        {
            string path = Path.Combine(RootFolder, titleName);
            Directory.CreateDirectory(path);
            return new StorageContainer(path);
        }
    }

    public class StorageContainer : IDisposable
    {
        internal StorageContainer(string path)
        {
            Path = path;
        }

        /// <summary>The container's folder.</summary>
        public string Path { get; }

        public void Dispose()
        {
        }
    }
}
