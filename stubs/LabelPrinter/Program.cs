// Stand-in for the label printer device: listens on a loopback TCP port (raw print port, default 9100)
// and writes each job it receives (everything sent on one connection) to a file in a folder.
// Usage: LabelPrinter.exe [port] [folder]    (defaults: 9100, ./printed)
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;

namespace LabelPrinter
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 9100;
            string folder = Path.GetFullPath(args.Length > 1 ? args[1] : "printed");
            Directory.CreateDirectory(folder);

            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("Label printer stand-in on 127.0.0.1:{0}, jobs to {1}", port, folder);

            int job = 0;
            while (true)
            {
                using (var client = listener.AcceptTcpClient())
                using (var data = new MemoryStream())
                {
                    client.GetStream().CopyTo(data);
                    job++;
                    string file = Path.Combine(folder, string.Format("job-{0:yyyyMMdd-HHmmss-fff}-{1}.prn", DateTime.Now, job));
                    File.WriteAllBytes(file, data.ToArray());
                    Console.WriteLine("Job {0}: {1} bytes -> {2}", job, data.Length, file);
                }
            }
        }
    }
}
