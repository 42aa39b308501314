using System;
using System.Collections.Generic;
using System.IO;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// Collects the binary data of a message (byte arrays, images) apart from its XML, by index. The
  /// combined form is the count of the blocks followed by each block's length and bytes.
  /// </summary>
  [Serializable]
  public sealed class BinaryManager : IBinaryManager
  {
    private readonly List<byte[]> _blocks;

    public BinaryManager()
    {
      _blocks = new List<byte[]>();
    }

    public BinaryManager(byte[] combinedBinaryData)
      : this()
    {
      if (combinedBinaryData == null)
      {
        return;
      }

      using (var reader = new BinaryReader(new MemoryStream(combinedBinaryData)))
      {
        int count = reader.ReadInt32();
        for (int i = 0; i < count; i++)
        {
          int length = reader.ReadInt32();
          _blocks.Add(reader.ReadBytes(length));
        }
      }
    }

    public int SaveBinary(byte[] data)
    {
      if (data == null)
      {
        throw new ArgumentNullException("data");
      }

      _blocks.Add(data);
      return _blocks.Count - 1;
    }

    public byte[] LoadBinary(int index)
    {
      return _blocks[index];
    }

    public byte[] CombineBinaryData()
    {
      using (var stream = new MemoryStream())
      {
        var writer = new BinaryWriter(stream);
        writer.Write(_blocks.Count);
        foreach (var block in _blocks)
        {
          writer.Write(block.Length);
          writer.Write(block);
        }
        writer.Flush();
        return stream.ToArray();
      }
    }
  }
}
