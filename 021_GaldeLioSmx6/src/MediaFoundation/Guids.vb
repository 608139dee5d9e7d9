' Identifiers of the Media Foundation, WASAPI and DirectSound objects the engine uses, as the
' Windows SDK defines them.
Namespace MediaFoundation

  Public NotInheritable Class Guids
    Public Shared ReadOnly IID_IAudioClient As New Guid("1CB9AD4C-DBFA-4c32-B178-C2F568A703B2")
    Public Shared ReadOnly IID_IAudioRenderClient As New Guid("F294ACFC-3146-4483-A7BF-ADDCA7C260E2")
    Public Shared ReadOnly IID_IAudioClock As New Guid("CD63314F-3FBA-4a1b-812C-EF96358728E7")
    Public Shared ReadOnly IID_IAudioStreamVolume As New Guid("93014887-242D-4068-8A15-CF5E93B90FE3")
    Public Shared ReadOnly IID_IAudioSessionControl As New Guid("F4B1A599-7266-4319-A8CA-E70ACB11E8CD")
    Public Shared ReadOnly IID_IClassFactory As New Guid("00000001-0000-0000-C000-000000000046")
    Public Shared ReadOnly IID_IKsPropertySet As New Guid("31EFAC30-515C-11d0-A9AA-00AA0061BE93")
    Public Shared ReadOnly IID_IPropertyStore As New Guid("886d8eeb-8cf2-4446-8d02-cdba1dbdcf99")
    Public Shared ReadOnly IID_IMFMetadataProvider As New Guid("56181D2D-E221-4adb-B1C8-3CEE6A53F76F")
    Public Shared ReadOnly CLSID_DirectSoundPrivate As New Guid("11AB3EC0-25EC-11d1-A4D8-00C04FC28ACA")
    Public Shared ReadOnly DSPROPSETID_DirectSoundDevice As New Guid("84624F82-25EC-11d1-A4D8-00C04FC28ACA")
    Public Shared ReadOnly KSDATAFORMAT_SUBTYPE_PCM As New Guid("00000001-0000-0010-8000-00aa00389b71")
    Public Shared ReadOnly PKEY_AudioEndpoint_GUID As New Guid("1da5d803-d492-4edd-8c23-e0c0ffee7f0e")
    Public Shared ReadOnly MF_SOURCE_READER_ASYNC_CALLBACK As New Guid("1e3dbeac-bb43-4c35-b507-cd644464c965")
    Public Shared ReadOnly MFNETSOURCE_STATISTICS_SERVICE As New Guid("3cb1f275-0505-4c5d-ae71-0a556344efa1")
    Public Shared ReadOnly MFNETSOURCE_STATISTICS As New Guid("3cb1f274-0505-4c5d-ae71-0a556344efa1")

    Public NotInheritable Class Services
      Public Shared ReadOnly MF_METADATA_PROVIDER_SERVICE As New Guid("DB214084-58A4-4d2e-B84F-6F755B2F7A0D")
    End Class

    Public NotInheritable Class MediaTypes
      Public Shared ReadOnly MFMediaType_Audio As New Guid("73647561-0000-0010-8000-00AA00389B71")
    End Class

    Public NotInheritable Class AudioFormats
      Public Shared ReadOnly MFAudioFormat_PCM As New Guid("00000001-0000-0010-8000-00AA00389B71")
    End Class

    Public NotInheritable Class Attributes
      Public Shared ReadOnly MF_MT_MAJOR_TYPE As New Guid("48eba18e-f8c9-4687-bf11-0a74c9f96a8f")
      Public Shared ReadOnly MF_MT_SUBTYPE As New Guid("f7e34c9a-42e8-4714-b74b-cb29d72c35e5")
      Public Shared ReadOnly MF_MT_AUDIO_NUM_CHANNELS As New Guid("37e48bf5-645e-4c5b-89de-ada9e29b696a")
      Public Shared ReadOnly MF_MT_AUDIO_SAMPLES_PER_SECOND As New Guid("5faeeae7-0290-4c31-9e8a-c534f68d9dba")
      Public Shared ReadOnly MF_MT_AUDIO_AVG_BYTES_PER_SECOND As New Guid("1aab75c8-cfef-451c-ab95-ac034b8e1731")
      Public Shared ReadOnly MF_MT_AUDIO_BLOCK_ALIGNMENT As New Guid("322de230-9eeb-43bd-ab7a-ff412251541d")
      Public Shared ReadOnly MF_MT_AUDIO_BITS_PER_SAMPLE As New Guid("f2deb57f-40fa-4764-aa33-ed4f2d1ff669")
      Public Shared ReadOnly MF_PD_DURATION As New Guid("6c990d33-bb8e-477a-8598-0d5d96fcd88a")
      Public Shared ReadOnly MF_SOURCE_READER_MEDIASOURCE_CHARACTERISTICS As New Guid("6d23f5c8-c5d7-4a9b-9971-5d11f8bca880")
      Public Shared ReadOnly MF_DEVSOURCE_ATTRIBUTE_SOURCE_TYPE As New Guid("c60ac5fe-252a-478f-a0ef-bc8fa5f7cad3")
      Public Shared ReadOnly MF_DEVSOURCE_ATTRIBUTE_SOURCE_TYPE_AUDCAP_GUID As New Guid("14dd9a1c-7cff-41be-b1b9-ba1ac6ecb571")
      Public Shared ReadOnly MF_DEVSOURCE_ATTRIBUTE_SOURCE_TYPE_AUDCAP_ENDPOINT_ID As New Guid("30da9258-feb9-47a7-a453-763a7a8e1c5f")
      Public Shared ReadOnly MFT_HW_TIMESTAMP_WITH_QPC_Attribute As New Guid("8d030fb8-cc43-4258-a22e-9210bef89be4")
      Public Shared ReadOnly MFNETSOURCE_AUTORECONNECTLIMIT As New Guid("3cb1f27a-0505-4c5d-ae71-0a556344efa1")
      Public Shared ReadOnly MFNETSOURCE_BUFFERINGTIME As New Guid("3cb1f276-0505-4c5d-ae71-0a556344efa1")
      Public Shared ReadOnly MFNETSOURCE_MAXBUFFERTIMEMS As New Guid("408b24e6-4038-4401-b5b2-fe701a9ebf10")
      Public Shared ReadOnly MFNETSOURCE_ENABLE_PRIVATEMODE As New Guid("824779d8-f18b-4405-8cf1-464fb5aa8f71")
      Public Shared ReadOnly MFNETSOURCE_THINNINGENABLED As New Guid("3cb1f277-0505-4c5d-ae71-0a556344efa1")
      Public Shared ReadOnly MFNETSOURCE_CACHEENABLED As New Guid("3cb1f279-0505-4c5d-ae71-0a556344efa1")
    End Class
  End Class

End Namespace
