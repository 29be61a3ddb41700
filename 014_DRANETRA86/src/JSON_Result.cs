// The digitalSTROM server's JSON answer {"result":{...},"ok":...}, as DRANETRA_Type reads it:
// JSON_Result.result for the job answers, DRANETRA_Type.result for the login tokens.
namespace DRANETRA_86
{
    public class JSON_Result
    {
        public Result result;
    }

    public class Result
    {
        public string applicationToken;
        public string token;
        public string value;
        public string name;
        public string consumption;
        public string meterValue;
        public string sensorValue;
        public string scene;
    }
}
