// Plain stand-in for the sprayer-cloud SDK's API client (Inovel.SprayTools.Web.Api.CustomersApi).
// The cloud service behind it cannot be had here, so every call is refused with an exception,
// which the program's callers catch and report like any failed connection.
using System;
using System.Collections.Generic;
using Inovel.SprayTools.Web.Model;

namespace Inovel.SprayTools.Web.Api
{
    /// <summary>Request settings shared by the calls of one client.</summary>
    public class Configuration
    {
        public string BasePath { get; set; }
        public Dictionary<string, string> DefaultHeader { get; } = new Dictionary<string, string>();
    }

    /// <summary>Client of the customer API of the sprayer cloud.</summary>
    public class CustomersApi
    {
        public CustomersApi(string basePath) { Configuration = new Configuration { BasePath = basePath }; }

        public Configuration Configuration { get; set; }

        /// <summary>
        /// Every method below ends here: where the SDK client sends an HTTP request to BasePath,
        /// this throws InvalidOperationException at once, so no call returns data or reaches a
        /// server; the void ones go through Refuse&lt;object&gt;.
        /// </summary>
        private T Refuse<T>() { throw new InvalidOperationException("Sprayer cloud not reachable (" + Configuration.BasePath + "): no SDK server in this build."); }
        private void Refuse() { Refuse<object>(); }

        public ModelClient GetClient(Guid customerId) => Refuse<ModelClient>();
        public Field AddField(Guid customerId, Field field) => Refuse<Field>();
        public void UpdateField(Guid customerId, Field field) => Refuse();
        public Field GetField(Guid customerId, Guid? fieldId, bool? withGeometry) => Refuse<Field>();
        public List<Field> GetFields(Guid customerId, bool withGeometry, bool? withDeleted) => Refuse<List<Field>>();
        public Job AddJob(Guid customerId, Job job) => Refuse<Job>();
        public void UpdateJob(Guid customerId, Job job) => Refuse();
        public Job GetJob(Guid customerId, Guid jobId) => Refuse<Job>();
        public List<Job> GetJobs(Guid customerId) => Refuse<List<Job>>();
        public List<JobSpray> GetJobSprays(Guid customerId, Guid jobId) => Refuse<List<JobSpray>>();
        public List<JournalSummaryEntry> GetJournalSummary(Guid customerId, DateTime from, DateTime to, Guid? deviceId, Guid? fieldId) => Refuse<List<JournalSummaryEntry>>();
        public ModelOperator AddOperator(Guid customerId, ModelOperator op) => Refuse<ModelOperator>();
        public void UpdateOperator(Guid customerId, ModelOperator op) => Refuse();
        public ModelOperator GetOperator(Guid customerId, Guid operatorId) => Refuse<ModelOperator>();
        public List<ModelOperator> GetOperators(Guid customerId) => Refuse<List<ModelOperator>>();
        public void DeleteOperator(Guid customerId, Guid operatorId) => Refuse();
        public List<Device> GetDevices(Guid customerId, bool? withDeleted) => Refuse<List<Device>>();
        public Device GetDevice(Guid customerId, Guid deviceId) => Refuse<Device>();
        public void DeleteDevice(Guid customerId, Guid deviceId) => Refuse();
        public DeviceConfiguration GetDeviceConfig(Guid customerId, Guid? deviceId) => Refuse<DeviceConfiguration>();
        public List<NozzleConfiguration> GetNozzleConfigurations(Guid customerId, Guid? deviceId) => Refuse<List<NozzleConfiguration>>();
        public List<Nozzle> GetNozzlesByDeviceId(Guid customerId, Guid? deviceId) => Refuse<List<Nozzle>>();
        public List<Manufacturer> GetAvailableManufacturers(Guid customerId) => Refuse<List<Manufacturer>>();
        public List<SprayProgram> GetSprayPrograms(Guid customerId, Guid? deviceId) => Refuse<List<SprayProgram>>();
        public void DeleteSprayProgram(Guid customerId, Guid programId) => Refuse();
    }
}
