// Stand-in for OPCAutomation, the COM automation wrapper of OPC DA, and for the local OPC server
// it talks to (there is no COM and no OPC server here). The "server" is OPCServer.Items: item IDs
// and their values, set by a test, or at start through the environment variable
// OPCAUTOMATION_ITEMS="ItemID=Value;ItemID=Value" (read at Connect). Reads answer with those values;
// an item ID it does not hold is refused by AddItems with OPC_E_UNKNOWNITEMID, as a server does.
// The AddItems arrays hold entries 1..numItems; OPCItems is indexed 1..Count, as the automation
// wrapper's collections are.
// Only the members CPTOPC calls.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace OPCAutomation
{
    public class OPCServer
    {
        // Error of AddItems for an item ID the server does not know.
        public const int OPC_E_UNKNOWNITEMID = unchecked((int)0xC0040007);

        // The server's items: item ID -> value.
        public static readonly ConcurrentDictionary<string, object> Items = new ConcurrentDictionary<string, object>();

        public OPCGroups OPCGroups { get; private set; }

        public void Connect(string progID)
        {
            var items = Environment.GetEnvironmentVariable("OPCAUTOMATION_ITEMS");
            if (!string.IsNullOrEmpty(items))
                foreach (var pair in items.Split(';'))
                {
                    var i = pair.IndexOf('=');
                    if (i > 0) Items[pair.Substring(0, i)] = pair.Substring(i + 1);
                }
            OPCGroups = new OPCGroups();
        }

        public void Disconnect()
        {
            OPCGroups = null;
        }
    }

    public class OPCGroups
    {
        private readonly List<OPCGroup> m_Groups = new List<OPCGroup>();

        public OPCGroup Add(string name)
        {
            var group = new OPCGroup(m_Groups.Count + 1);
            m_Groups.Add(group);
            return group;
        }

        public void Remove(int serverHandle)
        {
            m_Groups.RemoveAll(g => g.ServerHandle == serverHandle);
        }
    }

    public class OPCGroup
    {
        internal OPCGroup(int serverHandle) { ServerHandle = serverHandle; }

        public int ServerHandle { get; }
        public int UpdateRate { get; set; }
        public bool IsActive { get; set; }
        public bool IsSubscribed { get; set; }
        public OPCItems OPCItems { get; } = new OPCItems();
    }

    public class OPCItems
    {
        private readonly List<OPCItem> m_Items = new List<OPCItem>();

        public int Count => m_Items.Count;

        // 1-based, as every collection of the automation wrapper.
        public OPCItem this[int index] => m_Items[index - 1];

        // itemIDs and clientHandles hold entries 1..numItems; the results are filled the same way.
        public void AddItems(int numItems, Array itemIDs, Array clientHandles, out Array serverHandles, out Array errors)
        {
            serverHandles = new int[numItems + 1];
            errors = new int[numItems + 1];
            for (var i = 1; i <= numItems; i++)
            {
                var id = (string)itemIDs.GetValue(i);
                if (id == null || !OPCServer.Items.ContainsKey(id))
                {
                    errors.SetValue(OPCServer.OPC_E_UNKNOWNITEMID, i);
                    continue;
                }
                var item = new OPCItem(id, Convert.ToInt32(clientHandles.GetValue(i)), m_Items.Count + 1);
                m_Items.Add(item);
                serverHandles.SetValue(item.ServerHandle, i);
            }
        }
    }

    public class OPCItem
    {
        public const short OPCDevice = 2;
        public const short OPCQualityGood = 192;
        public const short OPCQualityBad = 0;

        internal OPCItem(string itemID, int clientHandle, int serverHandle)
        {
            ItemID = itemID;
            ClientHandle = clientHandle;
            ServerHandle = serverHandle;
        }

        public string ItemID { get; }
        public int ClientHandle { get; }
        public int ServerHandle { get; }
        public object Value { get; private set; }
        public short Quality { get; private set; } = OPCQualityBad;
        public DateTime TimeStamp { get; private set; }

        // Reads the item from the server (the source, cache or device, makes no difference here).
        public void Read(short source, [Optional] out object value, [Optional] out object quality, [Optional] out object timeStamp)
        {
            if (OPCServer.Items.TryGetValue(ItemID, out var current))
            {
                Value = current;
                Quality = OPCQualityGood;
            }
            else
                Quality = OPCQualityBad;
            TimeStamp = DateTime.UtcNow;
            value = Value;
            quality = Quality;
            timeStamp = TimeStamp;
        }
    }
}
