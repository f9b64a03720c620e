/* Stand-in for bassdsd.dll, the audio library's DSD add-on (a Windows DLL), built as libbassdsd.so,
   where Mono finds it for "bassdsd.dll". It hands the file to the decoder that the Bass.Net
   stand-in gives it at BASS_Init and returns that stream's handle: PCM at freq. */
typedef int (*decoder_t)(const char *file, int freq);
static decoder_t decoder;

void BASS_DSD_SetDecoder(decoder_t given) { decoder = given; }

int BASS_DSD_StreamCreateFile(int mem, const char *file, long long offset, long long length, int flags, int freq)
{
    return decoder ? decoder(file, freq) : 0;
}
