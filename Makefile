# make test: builds the stand-ins in stubs/, the program and its tests, and runs the tests.
# make run: builds the same and starts the program beside the stand-in measurement program (needs a display).
CFLAGS ?= -O2 -Wall
STUBS = stubs/libMessageTransceiver.so stubs/libSharedMemory.so stubs/me-standin
XUNIT = $(or $(NUGET_PACKAGES),$(HOME)/.nuget/packages)/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
export LD_LIBRARY_PATH := $(CURDIR)/stubs

stubs/lib%.so: stubs/%.c stubs/transceiver_address.h
	$(CC) $(CFLAGS) -shared -fPIC -o $@ $<

stubs/me-standin: stubs/me-standin.c stubs/transceiver_address.h
	$(CC) $(CFLAGS) -o $@ $<

# Mono opens the display once and closes it before it opens it for good; -noreset keeps Xvfb from
# resetting in between, when the second connection can fail.
XVFB_RUN = xvfb-run -a -s "-screen 0 1280x1024x24 -noreset"

test: $(STUBS)
	dotnet build tests/RemoteControllerVB.Tests.vbproj
	stubs/me-standin ME 1500 & pid=$$!; \
	$(XVFB_RUN) mono $(XUNIT) tests/bin/Debug/net48/RemoteControllerVB.Tests.dll; status=$$?; \
	kill $$pid; exit $$status

run: $(STUBS)
	dotnet build src/RemoteControllerVB.vbproj
	stubs/me-standin & pid=$$!; \
	mono src/bin/Debug/net48/RemoteControllerVB.exe; status=$$?; \
	kill $$pid; exit $$status

.PHONY: test run
