// Stand-in for the FDT 2 common components: a data subset stored as a file of a folder; the folder's index file
// (FileName) lists the subset files as JSON.
using System;
using System.IO;
using System.Runtime.Serialization;

namespace Fdt.Frame.Storage
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SubsetFile
    {
        /// <summary>Name of the index file of a folder of subset files.</summary>
        public const string FileName = "SubsetFiles.json";

        public SubsetFile(string key, string folder)
        {
            Key = key;
            Folder = folder;
            DataFileName = Guid.NewGuid().ToString("N") + ".bin";
        }

        [DataMember]
        public string Key { get; set; }

        [DataMember]
        public string Descriptor { get; set; }

        [DataMember]
        public string DataFileName { get; set; }

        [DataMember]
        public string Folder { get; set; }

        /// <summary>Sets the folder of a subset file read from an index file.</summary>
        public void InitializeDataFolder(string folder)
        {
            Folder = folder;
        }

        public byte[] LoadData()
        {
            string path = Path.Combine(Folder, DataFileName);
            return File.Exists(path) ? File.ReadAllBytes(path) : null;
        }

        public void SaveData(byte[] data)
        {
            Directory.CreateDirectory(Folder);
            File.WriteAllBytes(Path.Combine(Folder, DataFileName), data ?? new byte[0]);
        }

        public void Delete()
        {
            string path = Path.Combine(Folder, DataFileName);
            if (File.Exists(path))
            {
                File.Delete(path);
            }
        }
    }
}
