// Stand-in for the vendor's publishing channels (Torlavex SDK, not available here): the channels
// that the product's files name.
namespace Torlavex.Models.App
{
    public enum PublishPlatform
    {
        Unknown,
        Release,
        ChinaSelf,
        ChinaEducation,
        ChinaThirdPartyJD,
        ChinaThirdPartyBaidu,
        Microsoft,
        ThirdPartyLenovo,
        Tool19_0,
        Tool19_1,
        Aud,
        Eng,
        Torlavex,
        VideoConverter,
        PowerFruit,
        ClientEvritraReader_Ofl,
        ClientEvritraReaderS_Ofl,
        ClientPNX_Desktop,
    }
}
