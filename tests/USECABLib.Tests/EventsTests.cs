#pragma warning disable 618
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;
using MSCabComponent;
using USECABLib;
using Xunit;

public class EventsTests
{
    // The runtime joins a COM object's events as the library declares them: the event interface
    // names its provider, which is made on the component's connection-point container.
    private static _IMSCabEvents_Event EventsOf(UCOMIConnectionPointContainer component)
    {
        var attr = typeof(_IMSCabEvents_Event).GetCustomAttribute<ComEventInterfaceAttribute>();
        // The binding flags let a non-public constructor be found, and the container is passed as
        // its only argument.
        return (_IMSCabEvents_Event)Activator.CreateInstance(attr.EventProvider,
            BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { component }, null);
    }

    [Fact]
    public void HandlerReceivesComponentEventsUntilRemoved()
    {
        var component = new ConnectionPointContainer();
        var events = EventsOf(component);
        var got = new List<string>();
        _IMSCabEvents_GetStatusEventHandler status = (done, total) => got.Add(done + "/" + total);

        events.GetStatus += status;
        component.Raise(sink => sink.GetStatus(3, 10));
        // No handler is attached for FilCompressed, so only the GetStatus call reaches got, where
        // 3 and 10 become "3/10".
        component.Raise(sink => sink.FilCompressed("a.txt"));
        Assert.Equal(new[] { "3/10" }, got);

        events.GetStatus -= status;
        Assert.Equal(0, component.AdvisedCount);
        // Removing a handler that is no longer attached must not throw, and with no sinks left the
        // raise reaches no handler.
        events.GetStatus -= status;
        component.Raise(sink => sink.GetStatus(4, 10));
        Assert.Single(got);
    }

    [Fact]
    public void EachAddIsOneAdvisoryAndRemovingOneKeepsTheOther()
    {
        var component = new ConnectionPointContainer();
        var events = EventsOf(component);
        int extracted = 0, errors = 0;
        _IMSCabEvents_FileExtractedEventHandler onFile = name => extracted++;
        _IMSCabEvents_RaiseErrorEventHandler onError = code => errors += code;

        events.FileExtracted += onFile;
        // The same delegate added twice makes two advisories, so one FileExtracted call counts 2.
        events.FileExtracted += onFile;
        events.RaiseError += onError;
        component.Raise(sink => { sink.FileExtracted("x"); sink.RaiseError(5); });
        Assert.Equal(2, extracted);
        Assert.Equal(5, errors);

        // This drops one FileExtracted advisory, so the next call brings the count to 3, and that
        // sink plus the RaiseError sink leave 2.
        events.FileExtracted -= onFile;
        component.Raise(sink => sink.FileExtracted("y"));
        Assert.Equal(3, extracted);
        Assert.Equal(2, component.AdvisedCount);

        ((IDisposable)events).Dispose();
        // Disposing the provider removed every remaining advisory.
        Assert.Equal(0, component.AdvisedCount);
    }

    [Fact]
    public void ComponentWithoutTheConnectionPointRefusesTheHandler()
    {
        var events = EventsOf(new NoEvents());
        Assert.ThrowsAny<Exception>(() => events.ShowStatus += done => { });
    }

    private class NoEvents : UCOMIConnectionPointContainer
    {
        public void EnumConnectionPoints(out UCOMIEnumConnectionPoints ppEnum) { throw new NotSupportedException(); }
        /// <summary>
        /// This throws for every interface, so attaching any handler on this container must fail.
        /// </summary>
        public void FindConnectionPoint(ref Guid riid, out UCOMIConnectionPoint ppCP) { throw new COMException("none", unchecked((int)0x80040200)); }
    }
}
