using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace wEditor.Extended
{
    /// <summary>
    /// A store of saved items kept by key in an XML file beside the program; TStore is the store
    /// itself, so that each store has its one instance.
    /// </summary>
    public abstract class XmlStore<TStore, TItem> where TStore : XmlStore<TStore, TItem>, new()
    {
        private static TStore instance;
        private static readonly XmlSerializer serializer = new XmlSerializer(typeof(TItem[]));
        private readonly Func<TItem, string> key;

        protected XmlStore(string fileName, Func<TItem, string> key)
        {
            FileName = Application.StartupPath + "//" + fileName;
            this.key = key;
        }

        public string FileName { get; set; }

        protected Dictionary<string, TItem> Items { get; } = new Dictionary<string, TItem>();

        public static TStore Instance()
        {
            return instance ?? (instance = new TStore());
        }

        public void Load()
        {
            Items.Clear();
            if (!File.Exists(FileName)) return;
            using (FileStream file = File.OpenRead(FileName))
            {
                foreach (TItem item in (TItem[])serializer.Deserialize(file))
                    Items[key(item)] = item;
            }
        }

        public void Save()
        {
            using (FileStream file = File.Create(FileName))
                serializer.Serialize(file, Items.Values.ToArray());
        }
    }
}
