using System;
using System.IO;
using System.Windows.Forms;

namespace FentaVan.IO
{
    /// <summary>The document a load/save service opens and saves.</summary>
    public interface ILoadSaveDocument
    {
        /// <summary>True when the document holds unsaved changes.</summary>
        bool DataChanged();
        /// <summary>Reads the service's FileName.</summary>
        bool LoadFile();
        /// <summary>Writes the service's FileName.</summary>
        bool SaveFile();
    }

    /// <summary>Opens and saves a document through the file dialogs.</summary>
    public interface ILoadSaveService
    {
        string Filter { get; set; }
        string FileName { get; set; }
        bool Load();
        bool Load(string fileName);
        bool Save();
        bool SaveAs();
        /// <summary>Asks whether to save unsaved changes; false when the user cancels.</summary>
        bool SecurityQuestion();
    }

    public static class Factory
    {
        public static ILoadSaveService GetLoadSaveService(ILoadSaveDocument document)
        {
            return new LoadSaveService(document);
        }
    }

    /// <summary>
    /// The file dialogs start in the folder of the last file opened or saved, which is kept in
    /// LastPathFile between runs.
    /// </summary>
    public class LoadSaveService : ILoadSaveService
    {
        private readonly ILoadSaveDocument document;

        public LoadSaveService(ILoadSaveDocument document)
        {
            this.document = document ?? throw new ArgumentNullException(nameof(document));
            Filter = string.Empty;
            FileName = string.Empty;
            LastPath = File.Exists(LastPathFile) ? File.ReadAllText(LastPathFile).Trim() : string.Empty;
        }

        public string Filter { get; set; }
        public string FileName { get; set; }
        /// <summary>The folder of the last file opened or saved.</summary>
        public string LastPath { get; set; }

        private static string LastPathFile =>
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Application.ProductName, "LoadSave.path");

        public bool Load()
        {
            if (!SecurityQuestion()) return false;
            using (var dialog = new OpenFileDialog { Filter = Filter, InitialDirectory = LastPath })
            {
                if (dialog.ShowDialog() != DialogResult.OK) return false;
                return Open(dialog.FileName);
            }
        }

        public bool Load(string fileName)
        {
            return SecurityQuestion() && Open(fileName);
        }

        private bool Open(string fileName)
        {
            FileName = fileName;
            Remember(fileName);
            return document.LoadFile();
        }

        public bool Save()
        {
            return FileName.Length == 0 ? SaveAs() : document.SaveFile();
        }

        public bool SaveAs()
        {
            using (var dialog = new SaveFileDialog { Filter = Filter, InitialDirectory = LastPath, FileName = Path.GetFileName(FileName) })
            {
                if (dialog.ShowDialog() != DialogResult.OK) return false;
                FileName = dialog.FileName;
                Remember(FileName);
                return document.SaveFile();
            }
        }

        public bool SecurityQuestion()
        {
            if (!document.DataChanged()) return true;
            switch (MessageBox.Show("Save the changes?", Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question))
            {
                case DialogResult.Yes:
                    // Goes on only when the save left nothing unsaved (a cancelled dialog does).
                    Save();
                    return !document.DataChanged();
                case DialogResult.No: return true;
                default: return false;
            }
        }

        protected virtual void Remember(string fileName)
        {
            LastPath = Path.GetDirectoryName(Path.GetFullPath(fileName));
            Directory.CreateDirectory(Path.GetDirectoryName(LastPathFile));
            File.WriteAllText(LastPathFile, LastPath);
        }
    }
}
