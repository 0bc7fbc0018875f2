// Stand-in for SQL-DMO (SQLDMO.Application / NameList), the COM library that FenvoNor's
// connection-string builder uses to list SQL Servers. There is no COM here: this class lists the
// SQL Server stand-in (stubs/SqlServer) at 127.0.0.1 on the port named by the environment variable
// SQLDMO_SQLSERVER_PORT, if something is listening there.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Net.Sockets;

namespace SQLDMO
{
    public class Application
    {
        public const string PortVariable = "SQLDMO_SQLSERVER_PORT";

        public NameList ListAvailableSQLServers()
        {
            var names = new List<string>();
            int port;
            if (int.TryParse(Environment.GetEnvironmentVariable(PortVariable), out port))
            {
                try
                {
                    using (var client = new TcpClient())
                    {
                        if (client.ConnectAsync("127.0.0.1", port).Wait(1000))
                            names.Add("127.0.0.1," + port);
                    }
                }
                catch (Exception)
                {
                }
            }
            return new NameList(names);
        }
    }

    public class NameList : IEnumerable
    {
        private readonly List<string> names;

        internal NameList(List<string> names)
        {
            this.names = names;
        }

        public IEnumerator GetEnumerator()
        {
            return names.GetEnumerator();
        }
    }
}
