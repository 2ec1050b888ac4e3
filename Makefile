# Build, test and start the configurator under Mono; README.md says how.
OUT = src/bin/Debug/net48

.PHONY: build test
build:
	dotnet build src/ECAT2610Configurator.vbproj

test:
	xvfb-run -a dotnet test tests/ECAT2610Configurator.Tests.vbproj
