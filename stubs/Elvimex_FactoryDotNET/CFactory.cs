// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): the factory that
// finds the simulated transport layers, interfaces, devices and cameras of the description file.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Elvimex_FactoryDotNET
{
    /// <summary>
    /// Open registers the factory under a handle and wraps each SimWorld transport layer once, so
    /// opening again changes nothing. UpdateCameraList needs Open first. It refills each
    /// interface's devices and the camera list from the interface item's children, skips a camera
    /// whose Drivers attribute lacks the requested driver unless that driver is undefined or all,
    /// and reuses the CCamera kept for each item. With EnableAutoForceIP, a camera that no one
    /// controls and that sits outside the interface subnet gets host number index+100 inside it.
    /// Close closes each kept camera and its device and empties every list.
    /// </summary>
    public class CFactory
    {
        public enum EDriverType { driverTypeUndefined = -1, FilterDriver = 0, SocketDriver = 1, FileFilter = 2, e_kRCDR_All = 3 }

        readonly Dictionary<SimItem, CCamera> cameras = new Dictionary<SimItem, CCamera>();
        readonly List<CCamera> cameraList = new List<CCamera>();
        readonly List<CTransportLayer> transportLayers = new List<CTransportLayer>();

        public bool EnableAutoForceIP { get; set; }
        public IntPtr FactoryHandle { get; private set; }
        public bool IsOpen { get; private set; }

        // Cameras found by the last UpdateCameraList/UpdateDeviceList.
        public List<CCamera> CameraList { get { return cameraList; } }
        // The transport layers, each with its interfaces, their devices and cameras.
        public List<CTransportLayer> TransportLayers { get { return transportLayers; } }

        public Elvimex_FactoryWrapper.EFactoryError Open(string configuration)
        {
            if (!IsOpen)
            {
                FactoryHandle = SimHandles.Add(this);
                foreach (SimItem tl in SimWorld.TransportLayers) transportLayers.Add(new CTransportLayer(tl));
                IsOpen = true;
                Elvimex_FactoryWrapper.Log("INFO", "Factory opened with " + transportLayers.Count + " transport layer(s)");
            }
            return Elvimex_FactoryWrapper.EFactoryError.Success;
        }

        // Closes every camera and device this factory opened.
        public Elvimex_FactoryWrapper.EFactoryError Close()
        {
            foreach (CCamera c in cameras.Values)
            {
                c.Close();
                if (c.m_ParentLocalDevice != null) c.m_ParentLocalDevice.CloseDevice();
            }
            cameras.Clear();
            cameraList.Clear();
            transportLayers.Clear();
            IsOpen = false;
            FactoryHandle = IntPtr.Zero;
            return Elvimex_FactoryWrapper.EFactoryError.Success;
        }

        public Elvimex_FactoryWrapper.EFactoryError UpdateDeviceList(EDriverType driverType)
        {
            return UpdateCameraList(driverType);
        }

        // Discovers the cameras reachable with the driver; a camera already found keeps its object.
        public Elvimex_FactoryWrapper.EFactoryError UpdateCameraList(EDriverType driverType)
        {
            if (!IsOpen) return Elvimex_FactoryWrapper.EFactoryError.NotInitialized;
            cameraList.Clear();
            foreach (CTransportLayer tl in transportLayers)
                foreach (CInterfaceLayer itf in tl.Interfaces)
                {
                    itf.Devices.Clear();
                    foreach (SimItem cam in itf.Item.Children)
                    {
                        List<EDriverType> drivers = cam.Attr("Drivers", "FilterDriver,SocketDriver").Split(',')
                            .Select(s => (EDriverType)Enum.Parse(typeof(EDriverType), s.Trim())).ToList();
                        bool any = driverType == EDriverType.driverTypeUndefined || driverType == EDriverType.e_kRCDR_All;
                        if (!any && !drivers.Contains(driverType)) continue;
                        if (EnableAutoForceIP) ForceIPIfOutsideSubnet(itf, cam);
                        CCamera c;
                        if (!cameras.TryGetValue(cam, out c))
                        {
                            c = new CCamera(cam, itf, any ? drivers[0] : driverType);
                            cameras[cam] = c;
                        }
                        itf.Devices.Add(c.m_ParentLocalDevice);
                        cameraList.Add(c);
                    }
                }
            return Elvimex_FactoryWrapper.EFactoryError.Success;
        }

        // GigE Vision ForceIP: a camera whose current address is outside the interface's subnet
        // gets a temporary address inside it (current IP registers 0x0024/0x0034/0x0044).
        static void ForceIPIfOutsideSubnet(CInterfaceLayer itf, SimItem cam)
        {
            CNode ip = itf.Map.Get("GevInterfaceSubnetIPAddress"), mask = itf.Map.Get("GevInterfaceSubnetMask");
            uint camIp;
            if (ip == null || mask == null || !cam.State.Registers.TryGetValue(0x0024, out camIp)) return;
            uint ifIp = (uint)(long)ip.Value, ifMask = (uint)(long)mask.Value;
            if ((camIp & ifMask) == (ifIp & ifMask) || cam.State.ControlOwner != null) return;
            uint host = (uint)(itf.Item.Children.IndexOf(cam) + 100);
            cam.State.Registers[0x0024] = (ifIp & ifMask) | (host & ~ifMask);
            cam.State.Registers[0x0034] = ifMask;
            cam.State.Registers[0x0044] = 0;
            Elvimex_FactoryWrapper.Log("INFO", "ForceIP: temporary address given to " + cam.Attr("MAC"), cam.Attr("MAC"));
        }
    }
}
