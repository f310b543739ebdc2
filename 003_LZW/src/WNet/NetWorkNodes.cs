/*
 * The collection that Cmds.WNetOE fills while it walks the network: one Node per resource found,
 * kept in the order of the walk and keyed by its dotted position.
 */
using System.Collections;

namespace WNet
{
    public class NetWorkNodes : IEnumerable
    {
        public class Node
        {
            public string Key;
            public int Scope;
            public int Type;
            public int DisplayType;
            public int Usage;
            public string LocalName;
            public string RemoteName;
            public string Comment;
            public string Provider;
        }

        private readonly ArrayList m_Nodes = new ArrayList();

        public void Add(string key, int scope, int type, int displayType, int usage, string localName, string remoteName, string comment, string provider)
        {
            m_Nodes.Add(new Node { Key = key, Scope = scope, Type = type, DisplayType = displayType, Usage = usage, LocalName = localName, RemoteName = remoteName, Comment = comment, Provider = provider });
        }

        public IEnumerator GetEnumerator() { return m_Nodes.GetEnumerator(); }
    }
}
