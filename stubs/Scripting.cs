// Stand-in for the COM Scripting runtime (scrrun.dll: FileSystemObject, TextStream, File, Folder),
// outside code that can't be had here. Only the members Logger2008 and TR2008 call, over System.IO.
// Paths come as the programs build them (gAppPath & "\x"); backslashes are turned into the
// platform separator. A TextStream reads the whole file when it is opened and writes each Write
// through to the file at once, so a stream that is never closed holds no file open.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace Scripting
{
    public enum IOMode { ForReading = 1, ForWriting = 2, ForAppending = 8 }

    public enum Tristate { TristateFalse = 0, TristateTrue = -1, TristateUseDefault = -2 }

    [Flags]
    public enum FileAttribute { Normal = 0, ReadOnly = 1, Hidden = 2, System = 4, Volume = 8, Directory = 16, Archive = 32 }

    public class FileSystemObject
    {
        internal static string Native(string path)
        {
            return Path.DirectorySeparatorChar == '\\' ? path : path.Replace('\\', Path.DirectorySeparatorChar);
        }

        static int LastSeparator(string path)
        {
            return path.TrimEnd('\\', '/').LastIndexOfAny(new[] { '\\', '/' });
        }

        public bool FileExists(string FileSpec) { return System.IO.File.Exists(Native(FileSpec)); }

        public bool FolderExists(string FolderSpec) { return Directory.Exists(Native(FolderSpec)); }

        public Folder CreateFolder(string Path)
        {
            if (FolderExists(Path)) throw new IOException("File already exists: " + Path);
            Directory.CreateDirectory(Native(Path));
            return new Folder(Path);
        }

        public void CopyFile(string Source, string Destination, bool OverWriteFiles = true)
        {
            string dst = Native(Destination);
            if (Directory.Exists(dst) || dst.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
                dst = System.IO.Path.Combine(dst, System.IO.Path.GetFileName(Native(Source)));
            System.IO.File.Copy(Native(Source), dst, OverWriteFiles);
        }

        public void DeleteFile(string FileSpec, bool Force = false)
        {
            string p = Native(FileSpec);
            if (!System.IO.File.Exists(p)) throw new FileNotFoundException("File not found", FileSpec);
            if (Force) System.IO.File.SetAttributes(p, FileAttributes.Normal);
            System.IO.File.Delete(p);
        }

        public void DeleteFolder(string FolderSpec, bool Force = false)
        {
            Directory.Delete(Native(FolderSpec), true);
        }

        public string GetFileName(string Path)
        {
            string p = Path.TrimEnd('\\', '/');
            return p.Substring(LastSeparator(p) + 1);
        }

        public string GetBaseName(string Path)
        {
            string n = GetFileName(Path);
            int dot = n.LastIndexOf('.');
            return dot < 0 ? n : n.Substring(0, dot);
        }

        public string GetExtensionName(string Path)
        {
            string n = GetFileName(Path);
            int dot = n.LastIndexOf('.');
            return dot < 0 ? "" : n.Substring(dot + 1);
        }

        public string GetParentFolderName(string Path)
        {
            int i = LastSeparator(Path);
            if (i < 0) return "";
            return i == 0 || Path[i - 1] == ':' ? Path.Substring(0, i + 1) : Path.Substring(0, i);
        }

        public File GetFile(string FilePath)
        {
            if (!FileExists(FilePath)) throw new FileNotFoundException("File not found", FilePath);
            return new File(System.IO.Path.GetFullPath(Native(FilePath)));
        }

        public Folder GetFolder(string FolderPath)
        {
            if (!FolderExists(FolderPath)) throw new DirectoryNotFoundException("Path not found: " + FolderPath);
            return new Folder(FolderPath);
        }

        public TextStream OpenTextFile(string FileName, IOMode IOMode = IOMode.ForReading, bool Create = false, Tristate Format = Tristate.TristateFalse)
        {
            return new TextStream(Native(FileName), IOMode, Create, Format == Tristate.TristateTrue);
        }

        public TextStream CreateTextFile(string FileName, bool Overwrite = true, bool Unicode = false)
        {
            if (!Overwrite && FileExists(FileName)) throw new IOException("File already exists: " + FileName);
            return new TextStream(Native(FileName), IOMode.ForWriting, true, Unicode);
        }
    }

    public class File
    {
        internal File(string path) { Path = path; }

        public string Path { get; }

        public string Name { get { return System.IO.Path.GetFileName(Path); } }

        public long Size { get { return new FileInfo(Path).Length; } }

        public DateTime DateLastModified { get { return System.IO.File.GetLastWriteTime(Path); } }

        public FileAttribute Attributes
        {
            get { return (FileAttribute)((int)System.IO.File.GetAttributes(Path) & 0x37); }
            set { System.IO.File.SetAttributes(Path, value == FileAttribute.Normal ? FileAttributes.Normal : (FileAttributes)((int)value & 0x27)); }
        }

        public TextStream OpenAsTextStream(IOMode IOMode = IOMode.ForReading, Tristate Format = Tristate.TristateFalse)
        {
            return new TextStream(Path, IOMode, false, Format == Tristate.TristateTrue);
        }
    }

    public class Folder
    {
        internal Folder(string path) { Path = path; }

        public string Path { get; }

        public Files Files { get { return new Files(FileSystemObject.Native(Path)); } }
    }

    public class Files : IEnumerable
    {
        readonly List<File> items = new List<File>();

        internal Files(string folder)
        {
            foreach (string f in Directory.GetFiles(folder).OrderBy(n => n, StringComparer.OrdinalIgnoreCase)) items.Add(new File(System.IO.Path.GetFullPath(f)));
        }

        public int Count { get { return items.Count; } }

        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public interface ITextStream
    {
        bool AtEndOfStream { get; }
        bool AtEndOfLine { get; }
        string ReadAll();
        string ReadLine();
        void Write(string Text);
        void WriteLine(string Text = "");
        void Close();
    }

    public class TextStream : ITextStream
    {
        readonly string path;
        readonly Encoding encoding;
        readonly bool reading;
        readonly string text;
        int pos;

        internal TextStream(string path, IOMode mode, bool create, bool unicode)
        {
            this.path = path;
            encoding = unicode ? Encoding.Unicode : Encoding.GetEncoding(1252);
            bool exists = System.IO.File.Exists(path);
            if (!exists && !create) throw new FileNotFoundException("File not found", path);
            if (mode == IOMode.ForReading)
            {
                reading = true;
                if (!exists) System.IO.File.WriteAllBytes(path, new byte[0]);
                using (var fs = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete))
                using (var sr = new StreamReader(fs, encoding, true))
                    text = sr.ReadToEnd();
            }
            else if (mode == IOMode.ForWriting || !exists)
            {
                System.IO.File.WriteAllBytes(path, unicode ? encoding.GetPreamble() : new byte[0]);
            }
        }

        public bool AtEndOfStream { get { CheckReading(); return pos >= text.Length; } }

        public bool AtEndOfLine { get { CheckReading(); return pos >= text.Length || text[pos] == '\r' || text[pos] == '\n'; } }

        public string ReadAll()
        {
            CheckReading();
            if (pos >= text.Length) throw new EndOfStreamException("Input past end of file");
            string s = text.Substring(pos);
            pos = text.Length;
            return s;
        }

        public string ReadLine()
        {
            CheckReading();
            if (pos >= text.Length) throw new EndOfStreamException("Input past end of file");
            int end = text.IndexOfAny(new[] { '\r', '\n' }, pos);
            if (end < 0) end = text.Length;
            string s = text.Substring(pos, end - pos);
            pos = end;
            if (pos < text.Length && text[pos] == '\r') pos++;
            if (pos < text.Length && text[pos] == '\n') pos++;
            return s;
        }

        public void Write(string Text)
        {
            if (reading) throw new IOException("Bad file mode");
            using (var fs = new FileStream(path, FileMode.Append, FileAccess.Write, FileShare.ReadWrite | FileShare.Delete))
            {
                byte[] b = encoding.GetBytes(Text ?? "");
                fs.Write(b, 0, b.Length);
            }
        }

        public void WriteLine(string Text = "") { Write(Text + "\r\n"); }

        public void Close() { }

        void CheckReading()
        {
            if (!reading) throw new IOException("Bad file mode");
        }
    }
}
