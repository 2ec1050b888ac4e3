# Build, test and start the configurator under Mono; README.md says how.
OUT = src/bin/Debug/net48
STUBS = $(CURDIR)/stubs/bin

.PHONY: build stubs test run
build:
	dotnet build src/ECAT2610Configurator.vbproj

stubs:
	mkdir -p $(STUBS)
	gcc -shared -fPIC -O2 -o $(STUBS)/libkernel32.so stubs/kernel32.c
	gcc -shared -fPIC -O2 -o $(STUBS)/libptyioctl.so stubs/ptyioctl.c -ldl
	gcc -O2 -o $(STUBS)/ecat2610-device stubs/ecat2610-device.c

test: stubs
	LD_LIBRARY_PATH=$(STUBS) MONO_IOMAP=all xvfb-run -a dotnet test tests/ECAT2610Configurator.Tests.vbproj

# The device stand-in serves COM1 in the program's folder while the configurator runs.
run: build stubs
	cd $(OUT) && { $(STUBS)/ecat2610-device COM1 device.log table.txt & dev=$$!; \
	  LD_PRELOAD=$(STUBS)/libptyioctl.so LD_LIBRARY_PATH=$(STUBS) MONO_IOMAP=all \
	  mono ECAT2610Configurator.exe; kill $$dev; }
