// Stand-in for the exceptions of the device maker's file library MyFileIO (MyFileIO.Exceptions).
using System;

namespace MyFileIO.Exceptions
{
    /// <summary>A data file (or database) is damaged.</summary>
    public class DataBrokenException : Exception
    {
        public DataBrokenException(string message) : base(message) { }
        public DataBrokenException(string message, Exception inner) : base(message, inner) { }
    }

    /// <summary>The device file does not exist or cannot be read.</summary>
    public class DataNotFoundException : Exception
    {
        public DataNotFoundException(string message) : base(message) { }
        public DataNotFoundException(string message, Exception inner) : base(message, inner) { }
    }

    /// <summary>The file is a device file, but its header or a data line is malformed.</summary>
    public class EquoFileFormatException : Exception
    {
        public EquoFileFormatException(string message) : base(message) { }
    }

    /// <summary>The file is not a device file at all (its first line is not FILE_TYPE).</summary>
    public class NotEquoFileException : Exception
    {
        public NotEquoFileException(string message) : base(message) { }
    }
}
