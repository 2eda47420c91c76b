// Stand-in for the dispatcher that starts SocketBridgeHost and feeds it requests. It listens on
// 127.0.0.1:PORT, takes one bridge, prints what the bridge sends, and sends each line typed on
// its input as one message (the licence first, then queries such as
// action=deck.pptx&path=/abs/deck.pptx&rel=/abs/thumbs, or DISCONNECT).
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

static class Dispatcher
{
    static void Main(string[] args)
    {
        var listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
        listener.Start();
        Console.WriteLine("listening on 127.0.0.1:" + args[0]);
        using (Socket bridge = listener.AcceptSocket())
        {
            var printer = new Thread(() =>
            {
                var buffer = new byte[4096];
                int read;
                while ((read = bridge.Receive(buffer)) > 0)
                    Console.WriteLine("< " + Encoding.UTF8.GetString(buffer, 0, read));
                Console.WriteLine("the bridge closed the connection");
                Environment.Exit(0);
            });
            printer.Start();
            string line;
            while ((line = Console.ReadLine()) != null)
                bridge.Send(Encoding.UTF8.GetBytes(line));
            printer.Join();
        }
    }
}
